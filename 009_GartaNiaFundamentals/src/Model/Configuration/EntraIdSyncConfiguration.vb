' Holds the settings of a scheduled synchronization service and converts them to and from the
' inherited Xml string. PackXml writes a single element, named after the runtime type, inside an
' <object> wrapper, with one attribute per setting. UnPackXml finds that element again and
' overwrites only the settings whose attributes are present. Settings whose attributes are missing
' keep their current values, which start as the field defaults.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class EntraIdSyncConfiguration
    Inherits Configuration
    Implements ISleep, IServicePriority

    ''' <summary>
    ''' Default sleep value; it survives any UnPackXml call whose XML has no "sleep" attribute.
    ''' </summary>
    Private _Sleep As Integer = 10

    Private _ServicePriority As Integer = 3

    ''' <summary>
    ''' 30 * 60 = 1800, kept as a plain integer.
    ''' </summary>
    Private _TimeOut As Integer = 30 * 60

    ''' <summary>
    ''' 23:00 by default. Saved as TimeSpan ticks: 23 hours = 23 × 36,000,000,000 = 828,000,000,000
    ''' ticks.
    ''' </summary>
    Private _TimeOfSynchronization As New TimeSpan(23, 0, 0)

    ''' <summary>
    ''' Type is set after the base constructor runs, so any value the base assigns to Type is
    ''' replaced with the synchronization kind.
    ''' </summary>
    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.EntraIdSyncronization
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Gartania Entra ID Synchronization Service"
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

    <Category("Properties")>
    Public Property TimeOfSynchronization As TimeSpan
      Get
        Return _TimeOfSynchronization
      End Get
      Set(value As TimeSpan)
        _TimeOfSynchronization = value
      End Set
    End Property

    Public Overrides Sub PackXml()

      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      ' The element name comes from GetType, but UnPackXml picks the element by position rather
      ' than by name, so a renamed or derived class still reads its own saved XML.
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)
      Me.SetAttribute(element, "servicePriority", Me.ServicePriority)
      Me.SetAttribute(element, "timeOut", Me.TimeOut)
      ' Written as a tick count, not as text, so UnPackXml must read it with GetLong and rebuild
      ' the TimeSpan. Switching either side to another format breaks values already saved.
      Me.SetAttribute(element, "timeOfSynchronization", Me.TimeOfSynchronization.Ticks)

      ' Xml is replaced as a whole each time, so nothing from an earlier Xml value is kept.
      Xml = document.OuterXml

    End Sub

    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      ' When the root is not <object>, or <object> has no children, the fallback takes the
      ' document's root element, so a bare element without the wrapper also loads.
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      ' Reached only when the first child of <object> is not an element. All current values then
      ' stay as they are.
      If element Is Nothing Then Return

      ' Each attribute is optional, so XML written before a setting existed keeps that setting's
      ' default, for example 23:00 for TimeOfSynchronization.
      If element.HasAttribute("sleep") Then
        Me.Sleep = SerializableObject.GetInteger(element, "sleep")
      End If

      If element.HasAttribute("servicePriority") Then
        Me.ServicePriority = SerializableObject.GetInteger(element, "servicePriority")
      End If

      If element.HasAttribute("timeOut") Then
        Me.TimeOut = SerializableObject.GetInteger(element, "timeOut")
      End If

      If element.HasAttribute("timeOfSynchronization") Then
        ' The stored long is turned back into a TimeSpan through the ticks constructor, so
        ' 828,000,000,000 gives 23:00:00.
        Me.TimeOfSynchronization = New TimeSpan(SerializableObject.GetLong(element, "timeOfSynchronization"))
      End If

    End Sub

  End Class

End Namespace

' Holds the settings of one background service and round-trips them through the inherited Xml
' string. The settings are poll sleep, service priority, time-out, a watched folder and a
' connection string. PackXml writes every property as an attribute of one element named after the
' runtime type, wrapped in an "object" root. UnPackXml reads that string back and overwrites only
' the properties whose attributes are present. The constructor fixes Type to the CVR import kind,
' and Sleep and ServicePriority are also reachable through ISleep and IServicePriority.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class CVRImportingConfiguration
    Inherits Configuration
    Implements ISleep, IServicePriority

    Private _Sleep As Integer = 10

    Private _ServicePriority As Integer = 3

    ''' <summary>
    ''' 30 * 60 evaluates to 1800, the value used until a timeOut attribute is unpacked or the
    ''' setter is called.
    ''' </summary>
    Private _TimeOut As Integer = 30 * 60

    ''' <summary>
    ''' No initializer, so WatchFolder and ConnectionString stay Nothing until set or unpacked, and
    ''' PackXml hands them to SetAttribute in that state.
    ''' </summary>
    Private _WatchFolder As String
    Private _ConnectionString As String

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.CVRImport
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "CVR Importing service"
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
    Public Property WatchFolder As String
      Get
        Return _WatchFolder
      End Get
      Set(value As String)
        _WatchFolder = value
      End Set
    End Property

    <Category("Properties")>
    Public Property ConnectionString As String
      Get
        Return _ConnectionString
      End Get
      Set(value As String)
        _ConnectionString = value
      End Set
    End Property

    ''' <summary>
    ''' Builds a new document on each call, so earlier Xml is replaced rather than merged.
    ''' Me.GetType.Name means a subclass would write its own type name as the element name. The
    ''' result is an object root with one child carrying the sleep, servicePriority, timeOut,
    ''' watchFolder and connectionString attributes.
    ''' </summary>
    Public Overrides Sub PackXml()

      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)
      Me.SetAttribute(element, "servicePriority", Me.ServicePriority)
      Me.SetAttribute(element, "timeOut", Me.TimeOut)
      Me.SetAttribute(element, "watchFolder", Me.WatchFolder)
      Me.SetAttribute(element, "connectionString", Me.ConnectionString)

      Xml = document.OuterXml

    End Sub

    ''' <summary>
    ''' LoadXml throws XmlException on an empty or malformed Xml string before any property changes.
    ''' The element name is never checked, so any first child of the object root is accepted.
    ''' </summary>
    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      ' Two layouts are read. In the packed form the attributes sit on the first child of the
      ' object root; in the flat form they sit directly on the document element. If the first
      ' child is a comment or text node, TryCast yields Nothing and nothing is read.
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      ' Missing attributes leave the field defaults or earlier values in place, so Xml without a
      ' timeOut attribute keeps 1800.
      If element Is Nothing Then Return

      If element.HasAttribute("sleep") Then
        Me.Sleep = SerializableObject.GetInteger(element, "sleep")
      End If

      If element.HasAttribute("servicePriority") Then
        Me.ServicePriority = SerializableObject.GetInteger(element, "servicePriority")
      End If

      If element.HasAttribute("timeOut") Then
        Me.TimeOut = SerializableObject.GetInteger(element, "timeOut")
      End If

      If element.HasAttribute("watchFolder") Then
        Me.WatchFolder = SerializableObject.GetString(element, "watchFolder")
      End If

      If element.HasAttribute("connectionString") Then
        Me.ConnectionString = SerializableObject.GetString(element, "connectionString")
      End If

    End Sub

  End Class

End Namespace

' Holds the settings of a document import service and persists them in the inherited Xml. The
' settings are poll sleep, a watched folder with subfolder names for processed and unprocessed
' items, an email account, subject and body, and a log size threshold in megabytes. PackXml writes
' all eight properties as attributes of one element, named after the runtime type, under an object
' root. UnPackXml parses Xml and copies back only the attributes it finds. The constructor sets
' Type to the document import kind, and Sleep is also exposed through ISleep.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class DocumentImporterConfiguration
    Inherits Configuration
    Implements ISleep

    Private _Sleep As Integer = 20

    ''' <summary>
    ''' String fields start as String.Empty rather than Nothing, so a fresh instance hands empty
    ''' strings, not Nothing, to SetAttribute when packed.
    ''' </summary>
    Private _WatchedFolder As String = String.Empty

    Private _SubFolderForProcessed As String = String.Empty

    Private _SubFolderForNotProcessed As String = String.Empty

    Private _EmailAccount As String = String.Empty

    Private _EmailSubject As String = String.Empty

    Private _EmailBody As String = String.Empty

    ''' <summary>
    ''' Default threshold of 5; the setter accepts any integer, including zero or negatives, without
    ''' checks.
    ''' </summary>
    Private _ClearLogAtSizeMb As Integer = 5

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.DocumentImport
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "Document import service"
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
    Public Property WatchedFolder As String
      Get
        Return _WatchedFolder
      End Get

      Set(value As String)
        _WatchedFolder = value
      End Set
    End Property

    <Category("Properties")>
    Public Property SubFolderForProcessed As String
      Get
        Return _SubFolderForProcessed
      End Get

      Set(value As String)
        _SubFolderForProcessed = value
      End Set
    End Property

    <Category("Properties")>
    Public Property SubFolderForNotProcessed As String
      Get
        Return _SubFolderForNotProcessed
      End Get

      Set(value As String)
        _SubFolderForNotProcessed = value
      End Set
    End Property

    <Category("Properties")>
    Public Property EmailAccount As String
      Get
        Return _EmailAccount
      End Get

      Set(value As String)
        _EmailAccount = value
      End Set
    End Property

    <Category("Properties")>
    Public Property EmailSubject As String
      Get
        Return _EmailSubject
      End Get

      Set(value As String)
        _EmailSubject = value
      End Set
    End Property

    <Category("Properties")>
    Public Property EmailBody As String
      Get
        Return _EmailBody
      End Get

      Set(value As String)
        _EmailBody = value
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

    ''' <summary>
    ''' A fresh XmlDocument on each call means stale attributes from a previous Xml value are
    ''' dropped. Reordering the attribute writes here does not affect UnPackXml, which looks each
    ''' attribute up by name.
    ''' </summary>
    Public Overrides Sub PackXml()

      ' create xml of configuration
      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)
      Me.SetAttribute(element, "watchedFolder", Me.WatchedFolder)

      Me.SetAttribute(element, "subFolderForProcessed", Me.SubFolderForProcessed)
      Me.SetAttribute(element, "subFolderForNotProcessed", Me.SubFolderForNotProcessed)

      Me.SetAttribute(element, "emailAccount", Me.EmailAccount)

      Me.SetAttribute(element, "emailSubject", Me.EmailSubject)

      Me.SetAttribute(element, "emailBody", Me.EmailBody)

      Me.SetAttribute(element, "clearLogAtSizeMb", Me.ClearLogAtSizeMb)

      Xml = document.OuterXml

    End Sub

    ''' <summary>
    ''' LoadXml throws XmlException on an empty or malformed Xml string before any property is
    ''' touched.
    ''' </summary>
    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      ' The first child of the object root is taken regardless of its name. When the root has no
      ' children the document element itself is read, so attributes written flat on the root still
      ' load.
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      ' A first child that is not an element makes TryCast return Nothing, and every property then
      ' keeps its current value.
      If (Not (element Is Nothing)) Then

        If (element.HasAttribute("sleep")) Then
          Me.Sleep = SerializableObject.GetInteger(element, "sleep")
        End If

        ' Each attribute is optional. Xml holding only sleep and watchedFolder changes those two
        ' and leaves the email and subfolder settings as they were.
        If (element.HasAttribute("watchedFolder")) Then
          Me.WatchedFolder = SerializableObject.GetString(element, "watchedFolder")
        End If

        If (element.HasAttribute("subFolderForProcessed")) Then
          Me.SubFolderForProcessed = SerializableObject.GetString(element, "subFolderForProcessed")
        End If

        If (element.HasAttribute("subFolderForNotProcessed")) Then
          Me.SubFolderForNotProcessed = SerializableObject.GetString(element, "subFolderForNotProcessed")
        End If

        If (element.HasAttribute("emailAccount")) Then
          Me.EmailAccount = SerializableObject.GetString(element, "emailAccount")
        End If

        If (element.HasAttribute("emailSubject")) Then
          Me.EmailSubject = SerializableObject.GetString(element, "emailSubject")
        End If

        If (element.HasAttribute("emailBody")) Then
          Me.EmailBody = SerializableObject.GetString(element, "emailBody")
        End If

        ' The log threshold is the only other integer here and goes through GetInteger like sleep;
        ' all remaining attributes are read as strings.
        If (element.HasAttribute("clearLogAtSizeMb")) Then
          Me.ClearLogAtSizeMb = SerializableObject.GetInteger(element, "clearLogAtSizeMb")
        End If
      End If

    End Sub

  End Class

End Namespace

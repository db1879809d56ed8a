' Holds one node of a publishing site's folder tree as a plain data object: identity, parent link,
' path, site, node kind and two loaded or rights flags. ToXml writes each field as an attribute of
' the element built by the base class, and FromXml reads the same attribute names back into a new
' node. The shared methods hold no logic of their own: lookups and folder creation are forwarded
' to provider.ExternalPublishNode. ExternalPublishSite supplies the site context for those calls.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

#If GartaNia_Core = True Then
  Imports Gartania.Licensing.Base
#End If

Namespace Model.ExternalPublish
  <CLSCompliant(True)> _
  Public Class ExternalPublishNode
    Inherits GartaNiaObject

#Region "Private member variables"

    Private _Id As Integer
    Private _Name As String
    Private _ChildLoaded As Boolean
    Private _CreateRigths As Boolean
    Private _ExternalPublishSiteId As Integer
    Private _NodeType As NodeType
    Private _Guid As Guid
    ''' <summary>
    ''' Starts at -1 rather than 0, so a node built with Create and never given a parent reads as
    ''' -1; FromXml always overwrites it with the stored attribute.
    ''' </summary>
    Private _ParentId As Integer = -1
    Private _Path As String

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Friend, so code outside the assembly must use Create or FromXml to get an instance.
    ''' </summary>
    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Factory, Load and Save methods"

    Public Shared Function Create(provider As Provider) As ExternalPublishNode
      Return New ExternalPublishNode(provider)
    End Function

    Public Overrides Sub Reload()

    End Sub

#End Region

#Region "Properties"

    Public Property ExternalPublishNodeId As Integer
      Get
        Return _Id
      End Get
      Set(value As Integer)
        _Id = value
      End Set
    End Property

    Public Property Name As String
      Get
        Return _Name
      End Get
      Set(value As String)
        _Name = value
      End Set
    End Property

    Public Property ChildLoaded As Boolean
      Get
        Return _ChildLoaded
      End Get
      Set(value As Boolean)
        _ChildLoaded = value
      End Set
    End Property

    Public Property CreateRigths As Boolean
      Get
        Return _CreateRigths
      End Get
      Set(value As Boolean)
        _CreateRigths = value
      End Set
    End Property

    Public Property ExternalPublishSiteId As Integer
      Get
        Return _ExternalPublishSiteId
      End Get
      Set(value As Integer)
        _ExternalPublishSiteId = value
      End Set
    End Property

    Public Property NodeType As NodeType
      Get
        Return _NodeType
      End Get
      Set(value As NodeType)
        _NodeType = value
      End Set
    End Property

    Public Property Guid As Guid
      Get
        Return _Guid
      End Get
      Set(value As Guid)
        _Guid = value
      End Set
    End Property

    Public Property ParentId As Integer
      Get
        Return _ParentId
      End Get
      Set(value As Integer)
        _ParentId = value
      End Set
    End Property

    Public Property Path As String
      Get
        Return _Path
      End Get
      Set(value As String)
        _Path = value
      End Set
    End Property

    ''' <summary>
    ''' True when the node has a positive id, or when its kind is one of the four SharePoint or FTP
    ''' root and list kinds, which count as correct even without an id. Example: id 0 with NodeType
    ''' FtpRoot gives True; id 0 with any other kind gives False; id 5 gives True whatever the kind.
    ''' </summary>
    Public ReadOnly Property IsCorrect As Boolean
      Get
        Return Me.ExternalPublishNodeId > 0 OrElse Me.NodeType = ExternalPublish.NodeType.SharePointList OrElse
                Me.NodeType = ExternalPublish.NodeType.SharePointRoot OrElse Me.NodeType = ExternalPublish.NodeType.FtpList OrElse
                Me.NodeType = ExternalPublish.NodeType.FtpRoot
      End Get
    End Property


#End Region

#Region "Xml Methods"

    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement

      currentElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "id", Me.ExternalPublishNodeId)
      SetAttribute(currentElement, "parentId", Me.ParentId)
      SetAttribute(currentElement, "name", Me.Name)
      SetAttribute(currentElement, "path", Me.Path)
      SetAttribute(currentElement, "externalPublishSiteId", Me.ExternalPublishSiteId)
      SetAttribute(currentElement, "childLoaded", Me.ChildLoaded)
      SetAttribute(currentElement, "createRigths", Me.CreateRigths)
      ' The enum is stored as its integer, and FromXml casts it back with CType, so renumbering
      ' NodeType would change the meaning of saved XML.
      SetAttribute(currentElement, "nodeType", CInt(Me.NodeType))
      ' Guid.ToString gives the default hyphenated form, which the Guid string constructor in
      ' FromXml parses back to the same value.
      SetAttribute(currentElement, "guid", Me.Guid.ToString)

      ' An absent Tag is written as an empty attribute, so after a round trip Tag is "" rather
      ' than Nothing.
      If (Not Tag Is Nothing) Then
        SetAttribute(currentElement, "tag", Me.Tag.ToString)
      Else
        SetAttribute(currentElement, "tag", "")
      End If

      Return currentElement

    End Function

    ''' <summary>
    ''' Unlike ExternalPublishSite.FromXml, the element name is not checked, so any element carrying
    ''' these attributes is accepted.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As ExternalPublishNode
      Dim res As New ExternalPublishNode(provider)

      If Not res Is Nothing Then
        res.ExternalPublishNodeId = SerializableObject.GetInteger(currentElement, "id")
        res.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
        res.Name = SerializableObject.GetString(currentElement, "name")
        ' Tag comes back as a string, so a non-string Tag survives only as the text its ToString
        ' produced in ToXml.
        res.Tag = SerializableObject.GetString(currentElement, "tag")
        res.Path = SerializableObject.GetString(currentElement, "path")
        res.ExternalPublishSiteId = SerializableObject.GetInteger(currentElement, "externalPublishSiteId")
        res.ChildLoaded = SerializableObject.GetBoolean(currentElement, "childLoaded")
        res.CreateRigths = SerializableObject.GetBoolean(currentElement, "createRigths")
        res.NodeType = CType(SerializableObject.GetInteger(currentElement, "nodeType"), NodeType)
        ' New Guid throws FormatException if the attribute is not a valid Guid string.
        res.Guid = New Guid(SerializableObject.GetString(currentElement, "guid"))
      End If

      Return res
    End Function

#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' The root folder is found by the provider's node store from the site alone; this method adds
    ''' nothing to the result.
    ''' </summary>
    Public Shared Function GetRootFolder(provider As Provider, externalPublishSite As ExternalPublishSite) As ExternalPublishNode

      Return provider.ExternalPublishNode.GetRootFolder(externalPublishSite)
    End Function

    ''' <summary>
    ''' Child folders are resolved by the provider for the given site and parent node.
    ''' </summary>
    Public Shared Function GetChildFolders(provider As Provider, externalPublishSite As ExternalPublishSite, node As ExternalPublishNode) As GartaNiaObjectList(Of ExternalPublishNode)
      Return provider.ExternalPublishNode.GetChildFolderList(externalPublishSite, node)
    End Function


    Public Shared Function GetSharedRootFolderList(provider As Provider, externalPublishSite As ExternalPublishSite) As GartaNiaObjectList(Of ExternalPublishNode)
      Return provider.ExternalPublishNode.GetSharedRootFolderList(externalPublishSite)
    End Function

    Public Shared Function GetFolderListByName(provider As Provider, externalPublishSite As ExternalPublishSite, nodeName As String) As GartaNiaObjectList(Of ExternalPublishNode)
      Return provider.ExternalPublishNode.GetFolderListByName(externalPublishSite, nodeName)
    End Function

    ''' <summary>
    ''' Returns nothing, so a caller wanting the new folder must look it up again, for example with
    ''' GetChildFolders or GetFolderListByName.
    ''' </summary>
    Public Shared Sub CreateFolder(provider As Provider, externalPublishSite As ExternalPublishSite, parentNode As ExternalPublishNode, nodeName As String)
      provider.ExternalPublishNode.CreateFolder(externalPublishSite, parentNode, nodeName)
    End Sub

#End Region


  End Class
End Namespace

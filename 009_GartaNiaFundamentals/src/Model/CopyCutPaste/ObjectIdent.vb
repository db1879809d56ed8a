' ObjectIdent holds a value copy of one tree node: the node-based constructor copies identity,
' parent and type-specific fields from a NodeBase, ToXml writes the scalar properties as
' attributes, and FromXml rebuilds an instance from them. The round trip loses NodeBase, Document,
' FileId, ShortCutId and IsNoVersion, so a rebuilt item keeps only what the attributes carry, and
' its Document is Nothing.
Namespace Model.CopyCutPaste
  Public Class ObjectIdent
    Inherits GartaNiaObject

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' nodeBase must not be Nothing, because its Id is read at once. document is kept only for
    ''' Message, Document, Media, Video and DocumentShortcut types.
    ''' </summary>
    Public Sub New(ByVal provider As Provider, ByVal nodeBase As Nodes.NodeBase, Optional ByVal document As Document = Nothing)
      MyBase.New(provider)
      Me.NodeBase = nodeBase
      Me.Id = nodeBase.Id
      Me.Name = nodeBase.Name
      Me.Type = nodeBase.ExtendedNodeType
      Me.ParentType = nodeBase.ParentNodeType
      Me.ParentId = nodeBase.Parent
      ' Type comes from ExtendedNodeType and selects which class nodeBase is cast to. If the
      ' runtime object does not match, for example a File type on a node that is not a Nodes.File,
      ' CType throws InvalidCastException. Types not listed keep only the common fields.
      Select Case Type
        Case Enums.NodeType.File
          OfflineState = CType(nodeBase, Nodes.File).OfflineState
        Case Enums.NodeType.Message, Enums.NodeType.Document, Enums.NodeType.Media, Enums.NodeType.Video
          OfflineState = CType(nodeBase, Nodes.Document).OfflineState
          FileId = CType(nodeBase, Nodes.Document).FileId
          If document IsNot Nothing Then
            Me.Document = document
            AttachmentCount = document.AttachmentCount
          End If
        ' Shortcuts keep the Document but not its AttachmentCount, and their OfflineState and
        ' FileId stay at their defaults.
        Case Enums.NodeType.DocumentShortcut
          If document IsNot Nothing Then
            Me.Document = document
          End If
          Me.ShortCutId = CType(nodeBase, Nodes.Document).ShortCutId
        Case Enums.NodeType.FileFolder, Enums.NodeType.FileSecurityMasterFolder, Enums.NodeType.MediaFolder
          OfflineState = CType(nodeBase, Nodes.FileFolder).OfflineState
          FileId = CType(nodeBase, Nodes.FileFolder).FileId
      End Select
    End Sub

    Public Property Id As Integer
    Public Property Type As Enums.NodeType
    Public Property Name As String
    Public Property IsNeedToMerge As Boolean
    Public Property ActionType As Enums.ActionType
    Public Property IsDraftVersion As Boolean
    ''' <summary>
    ''' Neither written by ToXml nor read by FromXml, so it is always False after a round trip.
    ''' </summary>
    Public Property IsNoVersion As Boolean = False
    Public Property OfflineState As Enums.OfflineState
    Public Property NewName As String
    Public Property ParentType As Enums.NodeType
    Public Property ParentId As Integer
    Public Property DocumentKey As String
    Public Property Document As Document
    Public Property AttachmentCount As Integer
    Public Property IsAllowCopyMove As Boolean
    Public Property FileId As Integer
    Public Property NodeBase As Nodes.NodeBase
    ''' <summary>
    ''' Stays 0 unless the node is a DocumentShortcut.
    ''' </summary>
    Public Property ShortCutId As Integer = 0
    Public Property IsAgendaItem As Boolean = False

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim instanceElement = MyBase.ToXml(parentElement)
      SetAttribute(instanceElement, "id", Id)
      SetAttribute(instanceElement, "type", CInt(Type))
      SetAttribute(instanceElement, "name", Name)
      SetAttribute(instanceElement, "isNeedToMerge", IsNeedToMerge)
      SetAttribute(instanceElement, "actionType", CInt(ActionType))
      SetAttribute(instanceElement, "isDraftVersion", IsDraftVersion)
      SetAttribute(instanceElement, "offlineState", CInt(OfflineState))
      SetAttribute(instanceElement, "parentType", CInt(ParentType))
      SetAttribute(instanceElement, "parentId", ParentId)
      SetAttribute(instanceElement, "newName", NewName)
      SetAttribute(instanceElement, "documentKey", DocumentKey)
      SetAttribute(instanceElement, "attachmentCount", AttachmentCount)
      SetAttribute(instanceElement, "isAllowCopyMove", IsAllowCopyMove)
      ' isAgendaItem is derived from AgendaItemId when a Document is loaded, e.g. 12 gives True
      ' and 0 gives False. Otherwise it is written from IsAgendaItem when that is set.
      If Document IsNot Nothing Then
        SetAttribute(instanceElement, "isAgendaItem", Document.AgendaItemId > 0)
      ElseIf IsAgendaItem Then
        SetAttribute(instanceElement, "isAgendaItem", IsAgendaItem)
      End If
      Return instanceElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ObjectIdent
      ' Built with the provider-only constructor, so NodeBase, Document, FileId and ShortCutId are
      ' left at their defaults.
      Dim objectIdent As New ObjectIdent(provider)
      objectIdent.Id = GetInteger(currentElement, "id")
      objectIdent.Type = CType(GetInteger(currentElement, "type"), Enums.NodeType)
      objectIdent.Name = GetString(currentElement, "name")
      objectIdent.IsNeedToMerge = GetBoolean(currentElement, "isNeedToMerge")
      objectIdent.ActionType = CType(GetInteger(currentElement, "actionType"), Enums.ActionType)
      objectIdent.IsDraftVersion = GetBoolean(currentElement, "isDraftVersion")
      objectIdent.OfflineState = CType(GetInteger(currentElement, "offlineState"), Enums.OfflineState)
      objectIdent.ParentType = CType(GetInteger(currentElement, "parentType"), Enums.NodeType)
      objectIdent.ParentId = GetInteger(currentElement, "parentId")
      objectIdent.NewName = GetString(currentElement, "newName")
      objectIdent.DocumentKey = GetString(currentElement, "documentKey")
      objectIdent.AttachmentCount = GetInteger(currentElement, "attachmentCount")
      objectIdent.IsAllowCopyMove = GetBoolean(currentElement, "isAllowCopyMove")
      ' ToXml omits this attribute when there is no Document and IsAgendaItem is False. When it is
      ' absent, the property keeps its default of False.
      If currentElement.Attributes("isAgendaItem") IsNot Nothing Then
        objectIdent.IsAgendaItem = GetBoolean(currentElement, "isAgendaItem")
      End If
      Return objectIdent
    End Function

  End Class
End Namespace

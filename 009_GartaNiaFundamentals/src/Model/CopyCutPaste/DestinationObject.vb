' Wraps a tree node as a paste destination by copying its id, name and extended node type into
' flat properties. Depending on that type, it also copies the offline state, the deleted flag and
' the file id.
Namespace Model.CopyCutPaste
  Public Class DestinationObject
    Inherits GartaNiaObject

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' node must not be null. Each cast assumes the node class matches its ExtendedNodeType,
    ''' otherwise it throws InvalidCastException. Other types keep OfflineState Unknown and FileId
    ''' 0.
    ''' </summary>
    Public Sub New(ByVal provider As Provider, ByVal node As Nodes.NodeBase)
      MyBase.New(provider)
      ' CorrectNodeBase returns the node unchanged, so NodeBase is the passed node and every later
      ' read goes through it.
      NodeBase = CorrectNodeBase(provider, node)
      Id = NodeBase.Id
      Name = NodeBase.Name
      Type = NodeBase.ExtendedNodeType
      ' Folder types fill OfflineState and FileId but leave DeletedState False. A plain File fills
      ' only OfflineState and keeps FileId 0.
      Select Case Type
        Case Enums.NodeType.File
          OfflineState = CType(NodeBase, Nodes.File).OfflineState
        Case Enums.NodeType.FileFolder, Enums.NodeType.FileSecurityMasterFolder, Enums.NodeType.MediaFolder
          OfflineState = CType(NodeBase, Nodes.FileFolder).OfflineState
          FileId = NodeBase.GetFileId()
        Case Enums.NodeType.Message, Enums.NodeType.Document, Enums.NodeType.Media, Enums.NodeType.Video
          OfflineState = CType(NodeBase, Nodes.Document).OfflineState
          DeletedState = CType(NodeBase, Nodes.Document).Deleted
          FileId = NodeBase.GetFileId()
      End Select
    End Sub

    Private Function CorrectNodeBase(ByVal provider As Provider, ByVal node As Nodes.NodeBase) As Nodes.NodeBase
      Return node
    End Function

    Public Property NodeBase As Nodes.NodeBase
    Public Property Id As Integer
    Public Property Type As Enums.NodeType
    Public Property Name As String
    Public Property OfflineState As Enums.OfflineState = Enums.OfflineState.Unknown
    Public Property DeletedState As Boolean
    ''' <summary>
    ''' Key is never assigned here and stays empty unless a caller sets it.
    ''' </summary>
    Public Property Key As String = String.Empty
    Public Property FileId As Integer = 0

    ''' <summary>
    ''' Because reloading does nothing, the values captured in the constructor stay as they were
    ''' even if the node changes later.
    ''' </summary>
    Public Overrides Sub Reload()
      'Nothing to do
    End Sub

  End Class
End Namespace

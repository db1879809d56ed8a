' Abstract provider for tree nodes of mixed types. Subclasses resolve single nodes, load tree
' levels and paths, search folders and Outlook items, and check and perform moves of several nodes
' at once. A node is identified by an id paired with a NodeType, often with a shortcut flag. XML
' elements become NodeBase models through the model's FromXml, with the provider passed along.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports System.Xml

Namespace Model.Providers.Nodes

  Public MustInherit Class NodeBase
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Nodes.NodeBase
      Return GartaNia.Fundamentals.Model.Nodes.NodeBase.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function OutlookSearchByNumber(searchText As String, freeTextSearch As Boolean, Optional recordIdString As String = "") As GartaNia.Fundamentals.Model.Nodes.NodeBase
    ''' <summary>
    ''' partId is required here, while recordIdString defaults to empty and skipFuzzinessSearch to
    ''' False when the caller omits them.
    ''' </summary>
    Public MustOverride Function OutlookSearchByContact(searchText As String, partId As Integer, Optional recordIdString As String = "", Optional skipFuzzinessSearch As Boolean = False) As GartaNia.Fundamentals.Model.Nodes.NodeBase

    Public MustOverride Function LoadByIdAndType(id As Integer, nodeType As NodeType, isShortcut As Boolean) As GartaNia.Fundamentals.Model.Nodes.NodeBase
    ''' <summary>
    ''' Takes the target node's id, type and shortcut flag, a file view id, a second node id and
    ''' type, an offline flag and three display flags, and returns a list of nodes.
    ''' </summary>
    Public MustOverride Function GetTreeToNode(id As Integer, nodeType As NodeType, isShortcut As Boolean, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOfflineNode As Boolean, showFormFolders As Boolean, showShortCuts As Boolean, showDocuments As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    ''' <summary>
    ''' Every argument after nodeType is optional. A call LoadTreeLevel(7, parentType, nodeType)
    ''' passes treeType, nextNodeType and destinationFolderType as Nothing, which for an enum is its
    ''' zero value. It passes fileViewId, nextNodeId, destinationFolderId and numberOfMru as 0,
    ''' partId as -2, and searchText and recordIdString as empty strings. showFormFolders and
    ''' showShortcuts become True and every other flag False.
    ''' </summary>
    Public MustOverride Function LoadTreeLevel(parentId As Integer, parentType As NodeType, nodeType As NodeType, Optional treeType As TreeType = Nothing, Optional fileViewId As Integer = 0, Optional nextNodeId As Integer = 0, Optional nextNodeType As NodeType = Nothing, Optional isOfflineNode As Boolean = False, Optional searchText As String = "", Optional partId As Integer = -2, Optional destinationFolderId As Integer = 0, Optional destinationFolderType As NodeType = Nothing, Optional numberOfMru As Integer = 0, Optional showFormFolders As Boolean = True, Optional showShortcuts As Boolean = True, Optional showFavouriteContentInTree As Boolean = False, Optional showDocuments As Boolean = False, Optional recordIdString As String = "", Optional skipRootNode As Boolean = False, Optional loadAll As Boolean = False, Optional skipPermissions As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Public MustOverride Function GetTreePath(parentId As Integer, parentType As NodeType, nodeType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    ''' <summary>
    ''' Unlike LoadTreeLevel, every argument is required, including an e-mail address and a contact
    ''' given by TableId and record id.
    ''' </summary>
    Public MustOverride Function LoadTreeLevelPart(nodeType As NodeType, emailAddress As String, treeType As TreeType, parentId As Integer, parentType As NodeType, ContactTableId As TableId, ContactRecordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Public MustOverride Function LoadMixedObjectsMoveRootLevel(MRUType As MostRecentlyUsedId, numberOfRecords As Integer, loadMRUFiles As Boolean, loadDocuments As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Public MustOverride Function LoadMixedObjectsKeywordAttachRootLevel(numberOfRecords As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    ''' <summary>
    ''' Both folder searches take a Model.Search object plus a record id string and return node
    ''' lists.
    ''' </summary>
    Public MustOverride Function SearchFileFolders(search As Model.Search, recordIdString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Public MustOverride Function SearchOuFolders(search As Model.Search, recordIdString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    ''' <summary>
    ''' Takes the same node list and target as MixedObjectsMove, so a move can be tested with
    ''' identical arguments first. The move itself also needs a culture name and an EmailGroupType.
    ''' </summary>
    Public MustOverride Function CheckMixedObjectsMoveAllowed(moveNodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), targetNode As GartaNia.Fundamentals.Model.Nodes.NodeBase) As Boolean
    Public MustOverride Function MixedObjectsMove(moveNodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase), targetNode As GartaNia.Fundamentals.Model.Nodes.NodeBase, cultureName As String, emailGroupType As EmailGroupType) As Boolean

  End Class

End Namespace

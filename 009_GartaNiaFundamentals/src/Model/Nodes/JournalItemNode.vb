Imports System.Xml
Namespace Model.Nodes
''' <summary>
''' Journal item node. Items nest under other items, and the alias is written to XML alongside the
''' base data.
''' </summary>
Public Class JournalItemNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.Item
        ' The parent type defaults to Item because journal items form their own hierarchy. Roots
        ' are loaded with parent id 0 and type Item.
        Me.ParentNodeType = Enums.NodeType.Item
    End Sub

    ''' <summary>
    '''     Create a new journal item
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created journal item</returns>
    Public Shared Function Create(ByVal provider As Provider) As JournalItemNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New JournalItemNode(provider)
    End Function

    ''' <summary>
    '''     Create a new journal item from a taxonomy item
    ''' </summary>
    ''' <param name="item">The item</param>
    ''' <returns>The new created journal item</returns>
    Public Shared Function Create(ByVal item As Model.HierachyItems.Taxonomy.Item) As JournalItemNode
        If item Is Nothing Then
            Throw New ArgumentNullException("item")
        End If

        If item.Provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Only the display name and id are copied. Alias stays Nothing.
        Return New JournalItemNode(item.Provider) With {.Name = item.DisplayName, .Id = item.Id}
    End Function

#End Region

#Region "Properties"

    Private _Alias As String
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim result = MyBase.ToXml(parentElement)

        ' Reads the backing field directly; this is the same value Alias returns.
        SetAttribute(result, "alias", _Alias)

        Return result
    End Function

#End Region

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            ' Disabled items get the disabled folder icon, and all others get the plain folder.
            If MyBase.Disabled = True Then Return Enums.Images.DisabledFolder
            Return Enums.Images.Folder
        End Get
    End Property
    Public Property [Alias] As String
        Get
            Return Me._Alias
        End Get
        Set(value As String)
            Me._Alias = value
        End Set
    End Property

#Region "TreeLevel"

    ''' <summary>
    '''     Load all journal node child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent journal node</param>
    ''' <param name="parentType">The type of the parent journal node</param>
    ''' <returns>A GartaNiaObjectList containing all journal nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Item, Enums.TreeType.Standard, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

    ''' <summary>
    '''     Load the root journal node
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>All journal node root nodes</returns>
    Public Shared Function LoadTreeRoot(ByVal provider As Provider) As GartaNiaObjectList(Of NodeBase)
        Dim result = New GartaNiaObjectList(Of NodeBase)()

        ' Parent id 0 with parent type Item selects the top level of the journal tree.
        result = JournalItemNode.LoadTreeLevel(provider, parentId:=0, parentType:=Enums.NodeType.Item)

        Return result
    End Function

    ''' <summary>
    '''     Get the tree path for a journal node
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the journal node</param>
    ''' <param name="parentType">The type of the journal node</param>
    ''' <returns>The nodes on the path to the journal node</returns>
    Public Shared Function GetPathTreeNode(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) _
        As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Here parentId is the journal node whose path is wanted, not its parent. The path is
        ' resolved for Item nodes.
        Return provider.NodeBase.GetTreePath(parentId, parentType, Enums.NodeType.Item)
    End Function

#End Region
End Class
End Namespace

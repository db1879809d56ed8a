' Abstract provider that builds menus for a node. Subclasses load context menu entries from a
' detailed description of the selection and tree state, and return a tool strip for a given
' context and record. XML elements become ContextMenu models through the model's FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Menu
Imports GartaNia.Fundamentals.Model.Menu
Imports GartaNia.Fundamentals.Objects.Menu
Imports System.Xml

Namespace Model.Providers.Menu

  Public MustInherit Class ContextMenu
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Menu.ContextMenu)

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Fully qualified because the simple name ContextMenu inside this class refers to the
    ''' provider, not the model.
    ''' </summary>
    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Menu.ContextMenu
      Return GartaNia.Fundamentals.Model.Menu.ContextMenu.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    ''' <summary>
    ''' The node is described by its type, record id, tree type and parent id. Flags cover
    ''' selection, explorer mode, offline state and the search bar, followed by a free-form tag and
    ''' the parent's node type. Multi-selection ids arrive as one String.
    ''' </summary>
    Public MustOverride Function LoadContextMenu(nodeType As GartaNia.Fundamentals.Enums.NodeType, recordId As Integer, treeType As TreeType, parentId As Integer, multipleSelectionIdList As String, isSelectionPublished As Boolean, explorerIsFavouriteFolder As Boolean, explorerIsAttachment As Boolean, isHierarchyItemExplorer As Boolean, isOfflineNode As Boolean, isSearchModeBarVisible As Boolean, tag As String, parentNodeType As GartaNia.Fundamentals.Enums.NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Menu.ContextMenu)
    ''' <summary>
    ''' Returns an Objects.Menu.ToolStrip, not the ContextMenu model this provider converts from
    ''' XML.
    ''' </summary>
    Public MustOverride Function GetToolStrip(context As GartaNia.Fundamentals.Enums.Menu.ToolStrip.ToolStripContext, recordId As Integer) As GartaNia.Fundamentals.Objects.Menu.ToolStrip

  End Class

End Namespace

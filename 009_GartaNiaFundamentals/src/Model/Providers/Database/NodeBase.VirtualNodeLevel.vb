' Builds the children of a virtual tree node by choosing a loader from the parent id and, for some
' ids, the tree kind. The method checks the id against fixed sets in order, and the first match
' picks the loader whose list becomes the result. The extra flags and ids go only to the loaders
' that take them. An id that matches nothing yields an empty list, so callers always get a list
' and never Nothing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.TempConstants
Imports GartaNia.Fundamentals.Helpers

Namespace Model.Providers.Database
Partial Public Class NodeBase
    Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

    ''' <summary>
    ''' Returns the node list for one level; the boolean flags and the file-view and next-node
    ''' arguments reach only the organisational-unit loader in the registry branch.
    ''' </summary>
    Private Function GetVirtualNodeLevel(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal showFormFolders As Boolean, ByVal showShortcuts As Boolean, Optional ByVal treeKind As TreeType = Nothing, Optional ByVal fileViewId As Integer = 0, Optional ByVal nextNodeId As Integer = 0, Optional ByVal nextNodeType As NodeType = Nothing, Optional ByVal isOfflineNode As Boolean = False, Optional ByVal loadAll As Boolean = False) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
        ' Default result, kept when no branch below matches the parent id.
        GetVirtualNodeLevel = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

        If parentId = 10 Then
            GetVirtualNodeLevel = DesignerFieldNode_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 47 Then
            ' The favourites loader gets 0 in place of parentId, and loadAll is forwarded only
            ' here.
            GetVirtualNodeLevel = Favourites_LoadTreeLevel(0, parentType, loadAll)
        ElseIf parentId = 109 Then
            ' This id deliberately yields an empty level with no loader call.
            GetVirtualNodeLevel = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
        ElseIf parentId = 9 OrElse parentId = 52 OrElse parentId = 104 OrElse parentId = 103 OrElse parentId = 112 Then
            ' Group nodes get False as the third argument for tree kind 56 and for the agenda
            ' tree, and True for every other tree kind, including the default when treeKind is
            ' omitted.
            If treeKind = 56 Then
                GetVirtualNodeLevel = GroupNode_LoadTreeLevel(parentId, parentType, False)
            ElseIf treeKind = TreeType.AgendaTree Then
                GetVirtualNodeLevel = GroupNode_LoadTreeLevel(parentId, parentType, False)
            Else
                GetVirtualNodeLevel = GroupNode_LoadTreeLevel(parentId, parentType, True)
            End If
        ElseIf parentId = 43 OrElse parentId = 51 Then
            GetVirtualNodeLevel = IconFolder_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 34 Then
            GetVirtualNodeLevel = ContactTypeItemNode_LoadTreeLevel(parentId, parentType)
        ElseIf treeKind = TreeType.Registry Then
            GetVirtualNodeLevel = OU_LoadTreeLevel(parentId, parentType, fileViewId, nextNodeId, nextNodeType, isOfflineNode, showFormFolders, showShortcuts, False)
        ElseIf parentId = 22 OrElse parentId = 21 OrElse parentId = 24 Then
            GetVirtualNodeLevel = Profile_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 11 OrElse parentId = 81 OrElse parentId = 82 OrElse parentId = 83 Then
            ' All form kinds are requested for each of these four parent ids.
            GetVirtualNodeLevel = Forms_LoadTreeLevel(parentId, parentType, GartaNia.Fundamentals.Enums.Designer.FormKind.All)
        ElseIf parentId = 17 OrElse parentId = 15 OrElse parentId = 16 OrElse parentId = 33 OrElse parentId = 36 OrElse parentId = 18 Then
            GetVirtualNodeLevel = AddressBookAdministrationNode_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 27 OrElse parentId = 28 OrElse parentId = 29 OrElse parentId = 30 OrElse parentId = 14 OrElse parentId = 13 OrElse parentId = 12 OrElse parentId = 93 OrElse parentId = 25 OrElse parentId = 26 OrElse parentId = 19 OrElse parentId = 98 Then
            ' The tree kind is passed through, so this loader can vary its result by tree.
            GetVirtualNodeLevel = DocumentsAndFilesAdministrationNode_LoadTreeLevel(parentId, parentType, treeKind)
        ElseIf parentId = 37 OrElse parentId = 38 OrElse parentId = 39 OrElse parentId = 73 OrElse parentId = 40 Then
            GetVirtualNodeLevel = UserDefinedMenuNode_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 41 Then
            GetVirtualNodeLevel = TaskListNode_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 99 Then
            GetVirtualNodeLevel = TaskListNode_LoadNotificationFolders(parentId, parentType)
        ElseIf parentId = 102 Then
            GetVirtualNodeLevel = DocumentFlowFolderNode_LoadDocumentFlowFolders(parentId, parentType)
        ElseIf parentId = 42 Then
            GetVirtualNodeLevel = MailListTypeNode_LoadTreeLevel(parentId, parentType)
        ElseIf parentId = 70 Then
            GetVirtualNodeLevel = LetterMailingList_LoadTreeLevel()
        ElseIf parentId = 72 Then
            GetVirtualNodeLevel = SearchCriteria_LoadTreeLevel()
        ElseIf parentId = 85 Then
            GetVirtualNodeLevel = Model.File.LoadMyOpenFiles(Me.Provider, -1)
            ' The file loader may return Nothing; replacing it keeps the never-Nothing result for
            ' callers.
            If GetVirtualNodeLevel Is Nothing Then
                GetVirtualNodeLevel = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            End If
        ElseIf parentId = 86 Then
            GetVirtualNodeLevel = Model.File.LoadDepartmentFiles(Me.Provider, -1)
            ' Same Nothing guard as for the open-files branch.
            If GetVirtualNodeLevel Is Nothing Then
                GetVirtualNodeLevel = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            End If
        ElseIf parentId = 87 Then
            ' Ids 87 and 113 make the identical agenda call, with the id itself passed on.
            GetVirtualNodeLevel = Agenda_LoadTreeLevel(parentId, parentType, treeKind)
        ElseIf parentId = 95 Then
            GetVirtualNodeLevel = GetCurrencyList()
        ElseIf parentId = 113 Then
            GetVirtualNodeLevel = Agenda_LoadTreeLevel(parentId, parentType, treeKind)
        End If
    End Function

End Class
End Namespace

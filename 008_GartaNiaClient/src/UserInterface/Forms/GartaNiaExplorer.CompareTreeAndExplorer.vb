#Region " Imports "

Imports CommonClasses
Imports Aspose.Slides
Imports Microsoft.WindowsAPICodePack.Shell
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Permissions
Imports CommonEnums
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.Tree
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports Aspose.Cells
Imports DevComponents.Instrumentation
Imports DevComponents.SuperGrid
Imports GartaNia.Client.BusinessLayer.BusinessObjects
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.SelectColleague
Imports GartaNia.Client.UserInterface.Tree
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Items
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.WebService.DAL.Services
Imports SSC = DevComponents.DotNetBar.SuperGrid.StyleClearFlags
Imports System.Text.RegularExpressions.Regex
#End Region

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase

#Region "Diverse"
    ''' <summary>
    ''' Remove the keytips
    ''' </summary>
    ''' <remarks>Run after the form has been created. Those shortcuts that need to be added should be handled
    ''' in OrganizeKeyTips on Focus change, AB, Org and Journal type.</remarks>
    Private Sub RemoveKeyTips()
        ' Every ribbon tab and button that has a KeyTips value set is cleared one by one here. A
        ' ribbon control that is not listed keeps its KeyTips value, so add new tabs and buttons
        ' to this list.
        OrganisationTab.KeyTips = String.Empty
        AddressBookRibbonTabItem.KeyTips = String.Empty
        JournalRibbonTabItem.KeyTips = String.Empty
        SearchTabItem.KeyTips = String.Empty
        TaskTabItem.KeyTips = String.Empty
        MediaTabItem.KeyTips = String.Empty
        RecycleBinRibbonTabItem.KeyTips = String.Empty
        MailListRibbonTabItem.KeyTips = String.Empty
        EPRibbonTabItem.KeyTips = String.Empty
        AgendaRibbonTabItem.KeyTips = String.Empty
        SigningRibbonTabItem.KeyTips = String.Empty
        OneDriveRibbonTabItem.KeyTips = String.Empty
        DigitalPostRibbonTabItem.KeyTips = String.Empty
        OUCreateButtonItem.KeyTips = String.Empty
        FolderOUCreateButton.KeyTips = String.Empty
        NewDocumentButton.KeyTips = String.Empty
        NewWorkflowFormButtonItem.KeyTips = String.Empty
        CheckOutButtonItem.KeyTips = String.Empty
        CheckInButtonItem.KeyTips = String.Empty
        ShowVersionButtonItem.KeyTips = String.Empty
        VersionsButtonItem.KeyTips = String.Empty
        PropertiesButtonItem.KeyTips = String.Empty
        DeleteButtonItem.KeyTips = String.Empty
        RefreshButtonItem.KeyTips = String.Empty
        ViewLogButtonItem.KeyTips = String.Empty
        PdfButtonItem.KeyTips = String.Empty
        ShareButtonItem.KeyTips = String.Empty
        ExternalPublishButtonItem.KeyTips = String.Empty
        QuickSearchButtonItem.KeyTips = String.Empty
        RequestSigningButtonItem.KeyTips = String.Empty
        TakeOfflineButtonItem.KeyTips = String.Empty
        SynchronizeGroupButtonItem.KeyTips = String.Empty
        GlobalSynchronozationButtonItem.KeyTips = String.Empty
        ABCreatePersonButtonItem.KeyTips = String.Empty
        ABCreateCompanyButtonItem.KeyTips = String.Empty
        ABCreatePersonToCompanyButtonItem.KeyTips = String.Empty
        ABCreateGroupButtonItem.KeyTips = String.Empty
        ABCreateWebUserButtonItem.KeyTips = String.Empty
        ABCreateCompanyFromCVRButtonItem.KeyTips = String.Empty
        ABPropertiesButtonItem.KeyTips = String.Empty
        ABDeleteButtonItem.KeyTips = String.Empty
        ABRefreshButtonItem.KeyTips = String.Empty
        ABMoveButtonItem.KeyTips = String.Empty
        OpenVCardButtonItem.KeyTips = String.Empty
        CompanyMergeButtonItem.KeyTips = String.Empty
        ABAddUserToGroupButtonItem.KeyTips = String.Empty
        ABAttachGroupButtonItem.KeyTips = String.Empty
        ABDetachGroupButtonItem.KeyTips = String.Empty
        AttachPersonButtonItem.KeyTips = String.Empty
        ABCreateAttachCompanyButtonItem.KeyTips = String.Empty
        ABCreateDetachButtonItem.KeyTips = String.Empty
        ABPrimaryPersonButtonItem.KeyTips = String.Empty
        ABShowRelatedProjectsButtonItem.KeyTips = String.Empty
        ABHideUserButtonItem.KeyTips = String.Empty
        ABEnableDisableContactButtonItem.KeyTips = String.Empty
        ABDeleteUserButtonItem.KeyTips = String.Empty
        ABContactViewsButtonItem.KeyTips = String.Empty
        ABCompanyViewsButtonItem.KeyTips = String.Empty
        ABSendButtonItem.KeyTips = String.Empty
        AB_SendShortcutButtonItem.KeyTips = String.Empty
        JournalCreateButtonItem.KeyTips = String.Empty
        JournalEditButtonItem.KeyTips = String.Empty
        JournalDeleteButtonItem.KeyTips = String.Empty
        JournalRefreshButtonItem.KeyTips = String.Empty
        JournalMoveButtonItem.KeyTips = String.Empty
        SearchListViewButtonItem.KeyTips = String.Empty
        SearchDetailedViewButtonItem.KeyTips = String.Empty
        SearchResultViewComboBox.KeyTips = String.Empty
        PageComboBox.KeyTips = String.Empty
        FirstPageButton.KeyTips = String.Empty
        PreviousPageButton.KeyTips = String.Empty
        NextPageButton.KeyTips = String.Empty
        LastPageButton.KeyTips = String.Empty
        ItemsComboBox.KeyTips = String.Empty
        SortComboBox.KeyTips = String.Empty
        SearchListAllButtonItem.KeyTips = String.Empty
        PrintSearchResultsButtonItem.KeyTips = String.Empty
        CreateTaskListButtonItem.KeyTips = String.Empty
        TaskAddGeneralButtonItem.KeyTips = String.Empty
        TaskEditButtonItem.KeyTips = String.Empty
        TaskDeleteButtonItem.KeyTips = String.Empty
        RefreshTasksButtonItem.KeyTips = String.Empty
        TaskMoveButtonItem.KeyTips = String.Empty
        TaskLocateFileButtonItem.KeyTips = String.Empty
        TaskShowRelatedFilePropertiesButtonItem.KeyTips = String.Empty
        TaskLocateDocumentButtonItem.KeyTips = String.Empty
        TaskShowRelatedDocumentPropertiesButtonItem.KeyTips = String.Empty
        TaskShowRelatedDocumentButtonItem.KeyTips = String.Empty
        TaskSendToButtonItem.KeyTips = String.Empty
        TaskSendEmailButtonItem.KeyTips = String.Empty
        MailListPrintToPDFButtonItem.KeyTips = String.Empty
        MailListImportToMailListButtonItem.KeyTips = String.Empty
        EPRepublishMarkedButtonItem.KeyTips = String.Empty
        EPUnpublishMarkedButtonItem.KeyTips = String.Empty
        EPMakeUnpublishedMarkedButtonItem.KeyTips = String.Empty
        EPPrintAsPDFButtonItem.KeyTips = String.Empty
        EmptyRecycleBinButtonItem.KeyTips = String.Empty
        RestoreButtonItem.KeyTips = String.Empty
        RestoreNewButtonItem.KeyTips = String.Empty
        DeletePermanentlyButtonItem.KeyTips = String.Empty
        FolderFileButtonItem.KeyTips = String.Empty
    End Sub
#End Region

#Region "CompareTreeAndExplorer"
    ''' <summary>
    ''' Compare the items in the tree with the items in the explorer
    ''' </summary>
    ''' <returns>True if the count of items equal (true) otherwise false</returns>
    ''' <remarks>Notice that we only look at first level of items</remarks>
    Private Function CompareTreeAndExporerItems() As Boolean
        ' Any exception raised while reading the tree or the explorer ends up as False. Callers
        ' therefore cannot tell a failed check from a real mismatch.
        Try
            'We extract all items that could possibly be in the tree with corresponding icons
            Dim treeOUItemDict = CompareTreeAndExplorerExtractTreeNodes()
            'Then the items in the explorer
            Dim explorerNodesDict = CompareTreeAndExplorerExtractExplorerOUItems()

            'And now we compare
            Return CompareTreeAndExplorerCompareTwoDictionary(treeOUItemDict, explorerNodesDict)
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Extract nodes from tree for those objects in the explorer to compare nodes in tree with nodes in explorer
    ''' </summary>
    ''' <returns>Dictionary with node type and list of NodeBase</returns>
    ''' <remarks>Only first onode level in the tree</remarks>
    Private Function CompareTreeAndExplorerExtractTreeNodes() As Dictionary(Of NodeType, List(Of NodeBase))
        Dim nodesDict As New Dictionary(Of NodeType, List(Of NodeBase))
        ' With no selected node or no children this returns an empty dictionary. If the explorer
        ' list is also empty, the comparison then reports them as equal.
        If OUTree Is Nothing OrElse OUTree.SelectedNode Is Nothing OrElse OUTree.SelectedNode.Nodes Is Nothing OrElse OUTree.SelectedNode.Nodes.Count = 0 Then Return nodesDict
        For indexNodes As Integer = 0 To OUTree.SelectedNode.Nodes.Count - 1
            ' Children whose Tag is missing or is not a NodeBase are skipped, so they never count
            ' as a difference.
            If OUTree.SelectedNode.Nodes(indexNodes) Is Nothing OrElse OUTree.SelectedNode.Nodes(indexNodes).Tag Is Nothing OrElse Not TypeOf OUTree.SelectedNode.Nodes(indexNodes).Tag Is NodeBase Then Continue For

            Dim _n = TryCast(OUTree.SelectedNode.Nodes(indexNodes).Tag, NodeBase)
            ' Only types in NodeTypeListForCompare are collected. Other types are ignored here and
            ' in the explorer extraction, so both sides are filtered by the same list.
            If _n Is Nothing OrElse Not NodeTypeListForCompare.Contains(_n.NodeType) Then Continue For

            Dim _listNodeBases As List(Of NodeBase)
            'Company and enterprise is the same in the explorer
            Dim _Type As NodeType = _n.NodeType
            ' Enterprise is folded into Company before grouping, so tree Enterprise id 5 matches
            ' explorer Company id 5. The explorer extraction folds types the same way, and
            ' changing one side without the other breaks the match.
            Select Case _Type
                'Company and Enterprise icons are the same so we show them the same way in the explorer
                Case NodeType.Enterprise
                    _Type = NodeType.Company
            End Select
            ' Nodes are grouped by type so that ids are compared only within the same type. The
            ' same id under two types is two different entries.
            If nodesDict.ContainsKey(_Type) Then
                _listNodeBases = nodesDict(_Type)
            Else
                'Create a new type and list
                _listNodeBases = New List(Of NodeBase)
                nodesDict.Add(_Type, _listNodeBases)
            End If
            _listNodeBases.Add(_n)
        Next
        Return nodesDict
    End Function

    ''' <summary>
    ''' Extract nodes from explorer for compare with nodes in tree
    ''' </summary>
    ''' <returns>Dictionary with node type and list of OUItem objects</returns>
    ''' <remarks>Only first objects from current level</remarks>
    Private Function CompareTreeAndExplorerExtractExplorerOUItems() As Dictionary(Of NodeType, List(Of OUItem))
        Dim explorerNodesDict As New Dictionary(Of NodeType, List(Of OUItem))
        ' An unset or empty binding source gives an empty dictionary, just as an empty tree does.
        If OUTreeExplorer.OUItemListBindingSource Is Nothing OrElse OUTreeExplorer.OUItemListBindingSource.Count = 0 Then Return explorerNodesDict
        For indexItem As Integer = 0 To OUTreeExplorer.OUItemListBindingSource.Count - 1
            ' Rows that are not OUItem are skipped, in the same way as non-NodeBase tags in the
            ' tree.
            If OUTreeExplorer.OUItemListBindingSource.Item(indexItem) Is Nothing OrElse Not TypeOf (OUTreeExplorer.OUItemListBindingSource.Item(indexItem)) Is OUItem Then Continue For
            Dim _Item = TryCast(OUTreeExplorer.OUItemListBindingSource.Item(indexItem), OUItem)
            If _Item Is Nothing OrElse Not NodeTypeListForCompare.Contains(_Item.Type) Then Continue For
            'Company and Enterprise are the same in the explorer
            Dim _Type As NodeType = _Item.Type
            Select Case _Type
                'Company and Enterprise icons are the same so we show them the same way in the explorer
                Case NodeType.Enterprise
                    _Type = NodeType.Company
            End Select
            Dim _listOUItems As List(Of OUItem)
            If explorerNodesDict.ContainsKey(_Type) Then
                _listOUItems = explorerNodesDict(_Type)
            Else
                'Create a new type and list
                _listOUItems = New List(Of OUItem)
                explorerNodesDict.Add(_Type, _listOUItems)
            End If
            _listOUItems.Add(_Item)
        Next
        Return explorerNodesDict
    End Function

    ''' <summary>
    ''' Creates list with type and then list with id and compare them.
    ''' </summary>
    ''' <param name="treeOUItemDict">Dictionary with type/list(Of id) from tree</param>
    ''' <param name="explorerNodesDict">Dictionary with type/list(Of id) from explorer</param>
    ''' <returns>False if no total equal otherwise true</returns>
    Private Function CompareTreeAndExplorerCompareTwoDictionary(treeOUItemDict As Dictionary(Of NodeType, List(Of NodeBase)), explorerNodesDict As Dictionary(Of NodeType, List(Of OUItem))) As Boolean
        Dim invalidCount As Integer = 0
        If treeOUItemDict Is Nothing Then invalidCount += 1
        If explorerNodesDict Is Nothing Then invalidCount += 1
        ' Both dictionaries Nothing gives True (invalidCount = 2). Exactly one Nothing gives
        ' False.
        If invalidCount > 0 Then Return invalidCount = 2
        ' A different number of types means a mismatch without looking at ids.
        If explorerNodesDict.Count <> treeOUItemDict.Count Then Return False
        'Create new foreach and check the ids for the type
        Dim listTypeTree As New List(Of Integer)
        For Each _Type In treeOUItemDict.Keys
            ' Types are turned into integers so the same sorted-list comparison can check that
            ' both sides hold the same set of types.
            listTypeTree.Add(CInt(_Type))
        Next
        Dim listTypeExplorer As New List(Of Integer)
        For Each _Type In explorerNodesDict.Keys
            listTypeExplorer.Add(CInt(_Type))
        Next

        If Not CompareTreeAndExplorerCompareTwoListInteger(listTypeTree, listTypeExplorer) Then Return False
        ' Once the type sets are known to be equal, every type from the tree is also a key in the
        ' explorer dictionary. The Item lookup below therefore cannot miss.
        For Each _type As NodeType In listTypeTree
            Dim _listIdTree As New List(Of Integer)
            For Each _NodeBase In treeOUItemDict.Item(_type)
                _listIdTree.Add(_NodeBase.Id)
            Next
            Dim _listIdExplorer As New List(Of Integer)
            For Each _OUItem In explorerNodesDict.Item(_type)
                _listIdExplorer.Add(_OUItem.Id)
            Next

            ' Ids are compared as sorted lists, so order does not matter but repeats do. For
            ' example, [3, 3, 7] against [3, 7, 7] is False, while [7, 3] against [3, 7] is True.
            If Not CompareTreeAndExplorerCompareTwoListInteger(_listIdTree, _listIdExplorer) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Compare two list of integer
    ''' </summary>
    ''' <param name="firstList">First list</param>
    ''' <param name="secondList">Second list</param>
    ''' <returns>True if equal False if not equal</returns>
    Private Function CompareTreeAndExplorerCompareTwoListInteger(firstList As List(Of Integer), secondList As List(Of Integer)) As Boolean
        Dim invalidCount As Integer = 0
        If firstList Is Nothing Then invalidCount += 1
        If secondList Is Nothing Then invalidCount += 1
        ' Both lists Nothing counts as equal and exactly one Nothing as not equal, matching the
        ' dictionary check.
        If invalidCount > 0 Then Return invalidCount = 2
        If firstList.Count <> secondList.Count Then Return False
        ' Sort reorders the lists passed in, so callers see their lists sorted afterwards. The
        ' callers here build new lists for each comparison and do not use them again.
        firstList.Sort()
        secondList.Sort()
        For indexElement As Integer = 0 To firstList.Count - 1
            ' After sorting, the lists are equal only when they hold the same values the same
            ' number of times. For example, [5, 1, 5] and [1, 5, 5] both become [1, 5, 5] and
            ' match.
            If firstList(indexElement) <> secondList(indexElement) Then Return False
        Next
        Return True
    End Function
#End Region
End Class
End Namespace

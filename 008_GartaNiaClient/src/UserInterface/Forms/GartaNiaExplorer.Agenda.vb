' This partial form class drives the agenda side of the main explorer window. It reacts to the
' agenda ribbon tab and the agenda tree, and switches the document area between the agenda
' explorer and the agenda browser depending on whether a published node is selected. Most ribbon
' clicks become an action object: a Perform*Action method fills it through a FillActionBaseFor*
' helper from the current selection, wraps it in Client.ActionModel.Action and calls Execute. The
' current selection comes from the tree when the tree has focus and from the agenda explorer
' otherwise. CheckCreateAgendaTree has to run before the explorer is handed the tree.
Imports System.ComponentModel
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Menu.ContextMenu
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Correspondence
Imports GartaNia.Client.Watchers
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Messaging
Imports GartaNia.Fundamentals.Model.Nodes.BasicNodes
Imports GartaNia.Fundamentals.Model.GartaniaClientSettings
Imports Convert = GartaNia.Fundamentals.Enums.Convert
Imports Enums = GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.Common
Imports Task = System.Threading.Tasks.Task
Imports GartaNia.Fundamentals.BusinessEntities
Imports GartaNia.Client.UserInterface.Dialogs.Asset
Imports GartaNia.Common
Imports GartaNia.Fundamentals.Exceptions

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

    ''' <summary>
    ''' Marks the agenda tab as checked and makes sure the tree and the browser exist. On the first
    ''' click it creates the agenda explorer, docks it, hides it and hands it the shared AgendaTree.
    ''' It then shows the browser when a published node is selected, and otherwise shows the
    ''' explorer. When the tab is not checked, it re-runs the handler of whichever tab is checked.
    ''' </summary>
    Private Sub AgendaButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaButtonItem.Click
        AgendaRibbonTabItem.Checked = True
        CheckCreateAgendaTree()
        CreateAgendaBrowserIfNotExists()
        ' Records whether the explorer existed before this click, so that only an explorer that
        ' was already there gets RefreshList further down; a newly created one is not refreshed
        ' here.
        Dim ftexplorerOld As Boolean = (AgendaExplorer IsNot Nothing)
        If AgendaExplorer Is Nothing Then
            AgendaExplorer = New AgendaExplorer
            AgendaExplorer.Dock = DockStyle.Fill
            AddExplorerToDocumentArea(AgendaExplorer)

            If AgendaRibbonTabItem.Checked Then HideExplorerInDocumentArea(AgendaExplorer)
            ' The explorer gets the same tree instance that CheckCreateAgendaTree just ensured, so
            ' both views work on one tree.
            AgendaExplorer.AgendaTree = AgendaTree
        Else
            HideExplorerInDocumentArea(AgendaExplorer)
        End If
        If AgendaRibbonTabItem.Checked Then
            If AgendaPublishedNodeSelected Then
                HideExplorerInDocumentArea(AgendaExplorer)
                CreateAgendaBrowserIfNotExists()
                If AgendaBrowser IsNot Nothing Then
                    AgendaBrowser.UpdateExplorerTypeAfterTreeSelectionChanged()
                End If

                ShowAgendaBrowser()
            Else
                AgendaExplorer.Show()
                AgendaExplorer.Focus()
                If ftexplorerOld Then
                    AgendaExplorer.RefreshList()
                End If
            End If

        Else 'RibbonTabItem toimintojen aktivointi
            ' The processing flag is cleared before AllTab_CheckedChanged is called directly, with
            ' the checked tab as sender and Nothing as the event arguments.
            Dim activeTab As RibbonTabItem = Me.GetCheckedTab()
            If activeTab IsNot Nothing Then
                AllTab_CheckedChanged_ProcessingFlag = False
                Me.AllTab_CheckedChanged(activeTab, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised only while a sort move and its tree refresh run. The move handlers lower it in a
    ''' Finally block, so an exception cannot leave it set, and they call CheckAgendaRibbonButtons
    ''' themselves afterwards.
    ''' </summary>
    Private Property IgnoreAgendaCheckRibbonButtons As Boolean

    ''' <summary>
    ''' If the tree has focus, the selected node's NodeType is mapped through
    ''' Convert.NodeTypeToAgendaObjectType. If the tree has focus but nothing is selected, the
    ''' result is -1. Without tree focus, the explorer's own CurrentObjectType is returned.
    ''' </summary>
    Public ReadOnly Property CurrentObjectType() As AgendaObjectType
        Get
            Dim fCurrentType As AgendaObjectType = -1
            If AgendaTree.Focused Then
                If AgendaTree.SelectedNodeBase IsNot Nothing Then
                    fCurrentType = Convert.NodeTypeToAgendaObjectType(AgendaTree.SelectedNodeBase.NodeType)
                End If
            Else
                fCurrentType = AgendaExplorer.CurrentObjectType
            End If

            Return fCurrentType
        End Get
    End Property

    ''' <summary>
    ''' Each read checks focus again, so two reads around a focus change can return nodes from
    ''' different views.
    ''' </summary>
    Private ReadOnly Property SelectedAgendaNode As NodeBase
        Get
            If AgendaTree.Focused Then
                Return AgendaTree.SelectedNodeBase
            Else
                Return AgendaExplorer.SelectedTreeExplorerNode
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the selected node only when it is an AgendaFolderNode. Otherwise the Get ends
    ''' without a Return, which in VB yields Nothing.
    ''' </summary>
    Private ReadOnly Property SelectedAgendaFolder As NodeBase
        Get
            If SelectedAgendaNode IsNot Nothing AndAlso SelectedAgendaNode.NodeType = NodeType.AgendaFolderNode Then
                Return SelectedAgendaNode
            End If
        End Get
    End Property

    ''' <summary>
    ''' The same as SelectedAgendaFolder, but for AgendaCommitteeNode; any other selection yields
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property SelectedAgendaCommittee As NodeBase
        Get
            If SelectedAgendaNode IsNot Nothing AndAlso SelectedAgendaNode.NodeType = NodeType.AgendaCommitteeNode Then
                Return SelectedAgendaNode
            End If
        End Get
    End Property

    ''' <summary>
    ''' True for a VirtualNode whose VirtualNodeType is AgendaPublished, or for a committee node
    ''' flagged IsAgendaPublishingNode. False for any other node or when nothing is selected. This
    ''' value decides between the browser and the explorer.
    ''' </summary>
    Private ReadOnly Property AgendaPublishedNodeSelected As Boolean
        Get
            If SelectedAgendaNode IsNot Nothing Then
                If SelectedAgendaNode.NodeType = NodeType.VirtualNode AndAlso DirectCast(SelectedAgendaNode, VirtualNode).VirtualNodeType = VirtualNodeType.AgendaPublished Then
                    Return True
                ElseIf SelectedAgendaNode.NodeType = NodeType.AgendaCommitteeNode AndAlso DirectCast(SelectedAgendaNode, AgendaCommitteeNode).IsAgendaPublishingNode Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A new tree is built only when AgendaPanel does not already host one. Because AgendaTree is
    ''' the source of Handles clauses, assigning a new instance also attaches those handlers to it.
    ''' Focus and the layout refresh happen on every call.
    ''' </summary>
    Private Sub CheckCreateAgendaTree()

        If Not AgendaPanel.Controls.Contains(AgendaTree) Then

            AgendaTree = New UI.GartaniaTreeView.AgendaTree()
            Me.AgendaTree.Dock = System.Windows.Forms.DockStyle.Fill
            Me.AgendaTree.Location = New System.Drawing.Point(1, 1)
            Me.AgendaTree.Name = "AgendaTree"
            Me.AgendaTree.TabIndex = 1

            AgendaPanel.Controls.Add(AgendaTree)
            AgendaTree.CrumbBar = ExplorerTreeViewPathSelector

            TopTableLayoutPanel.Visible = True

        End If

        AgendaTree.Focus()
        TopTableLayoutPanel.Refresh()
    End Sub

    ''' <summary>
    ''' Acts only when the explorer manager allows responding to selection and the tree has a
    ''' selected node. It first swaps the browser and the explorer, then runs the node-based
    ''' overload. After that it checks the ribbon buttons again, this time against
    ''' SelectedAgendaNode, which comes from the explorer when the tree is not focused.
    ''' </summary>
    Private Sub AgendaTree_AfterNodeSelect(sender As Object, e As EventArgs) Handles AgendaTree.AfterNodeSelect
        If GartaNia.Client.Common.MyApplication.ExplorerManager.RespondToSelect AndAlso AgendaTree.SelectedNode IsNot Nothing Then

            If SelectedAgendaNode IsNot Nothing Then
                If AgendaPublishedNodeSelected Then
                    HideExplorerInDocumentArea(AgendaBrowser)
                    CreateAgendaBrowserIfNotExists()

                    If AgendaBrowser IsNot Nothing Then
                        AgendaBrowser.UpdateExplorerTypeAfterTreeSelectionChanged()
                    End If

                    ShowAgendaBrowser()
                Else
                    HideAgendaBrowser()
                    AgendaExplorer.Show()
                End If
            End If

            ' e must be an AdvTreeNodeEventArgs; DirectCast throws for any other argument type.
            AgendaTree_AfterNodeSelect(DirectCast(e, AdvTreeNodeEventArgs).Node)
            CheckAgendaRibbonButtons(AgendaTree.SelectedNode, SelectedAgendaNode)
        End If
    End Sub

    ''' <summary>
    ''' nb stays Nothing when the node or its Tag is missing, or when Tag is not a NodeBase
    ''' (TryCast). The button check still runs with that Nothing.
    ''' </summary>
    Private Sub AgendaTree_AfterNodeSelect(node As Node)
        Dim nb As NodeBase
        If node IsNot Nothing AndAlso node.Tag IsNot Nothing Then
            nb = TryCast(node.Tag, NodeBase)
        End If

        CheckAgendaRibbonButtons(node, nb)

        TopTableLayoutPanel.Visible = True
        TopTableLayoutPanel.Refresh()
    End Sub

    ''' <summary>
    ''' The folder is always created relative to the tree's selected node, even when the explorer
    ''' has focus; focus only sets OpenerType. Nothing happens when the tree has no selection.
    ''' </summary>
    Private Sub AgendaFolderAddGartaNiaRibbonButton_Click(sender As Object, e As EventArgs) Handles AgendaFolderAddGartaNiaRibbonButton.Click
        Dim fSelectedNodeBase As NodeBase = AgendaTree.SelectedNodeBase
        If fSelectedNodeBase IsNot Nothing Then
            Dim fAction As New Client.ActionModel.AgendaAction
            fAction.Job = Enums.Job.AgendaAddFolder
            fAction.Id = fSelectedNodeBase.Id
            fAction.ParentId = fSelectedNodeBase.Parent
            fAction.Type = fSelectedNodeBase.NodeType
            fAction.ParentType = fSelectedNodeBase.ParentNodeType
            fAction.Tree = AgendaTree
            fAction.Explorer = AgendaExplorer
            If AgendaTree.Focused Then
                fAction.OpenerType = Client.ActionModel.Action.OpenerType.TreeView
            Else
                fAction.OpenerType = Client.ActionModel.Action.OpenerType.RibbonButton
            End If
            Dim fMainAction As New Client.ActionModel.Action(fAction)
            fMainAction.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the folder-add handler, but with the AgendaAddCommittee job.
    ''' </summary>
    Private Sub AgendaCommitteeAddGartaNiaRibbonButton_Click(sender As Object, e As EventArgs) Handles AgendaCommitteeAddGartaNiaRibbonButton.Click
        Dim fSelectedNodeBase As NodeBase = AgendaTree.SelectedNodeBase
        If fSelectedNodeBase IsNot Nothing Then
            Dim fAction As New Client.ActionModel.AgendaAction
            fAction.Job = Enums.Job.AgendaAddCommittee
            fAction.Id = fSelectedNodeBase.Id
            fAction.ParentId = fSelectedNodeBase.Parent
            fAction.Type = fSelectedNodeBase.NodeType
            fAction.ParentType = fSelectedNodeBase.ParentNodeType
            fAction.Tree = AgendaTree
            fAction.Explorer = AgendaExplorer
            If AgendaTree.Focused Then
                fAction.OpenerType = Client.ActionModel.Action.OpenerType.TreeView
            Else
                fAction.OpenerType = Client.ActionModel.Action.OpenerType.RibbonButton
            End If
            Dim fMainAction As New Client.ActionModel.Action(fAction)
            fMainAction.Execute()
        End If
    End Sub


    ''' <summary>
    ''' Requires a selected tree node whose Tag is a NodeBase; there is no guard here. After the
    ''' server-side sort, the children of that same node are reloaded so the tree shows the new
    ''' order.
    ''' </summary>
    Private Sub AgendaSortByNameGartaNiaRibbonButton_Click(sender As Object, e As EventArgs) Handles AgendaSortByNameGartaNiaRibbonButton.Click
        Dim fNodeBase As NodeBase = CType(AgendaTree.SelectedNode.Tag, NodeBase)
        Folder.SortAlphabetically(GartaNia.Client.Common.MyApplication.Provider, fNodeBase.NodeType, fNodeBase.Id)

        GartaniaTreeNodeWatcher.Instance.RefreshChildren(fNodeBase.Id, fNodeBase.NodeType, AgendaTree, True, Nothing, True, 0, Nothing, -1L, True)
    End Sub

    ''' <summary>
    ''' Moves the selected node one place up among its siblings, then reloads the parent's children
    ''' and restores the selection through RefreshAfterChengeSorting.
    ''' </summary>
    Private Sub AgendaSortMoveUpGartaNiaRibbonButton_Click(sender As Object, e As EventArgs) Handles AgendaSortMoveUpGartaNiaRibbonButton.Click
        If SelectedAgendaNode IsNot Nothing Then
            IgnoreAgendaCheckRibbonButtons = True
            Try
                Dim fNodeBase As NodeBase = SelectedAgendaNode
                Folder.SortMoveUp(GartaNia.Client.Common.MyApplication.Provider, fNodeBase.NodeType, fNodeBase.Id)
                RefreshAfterChengeSorting(fNodeBase)
            Finally
                IgnoreAgendaCheckRibbonButtons = False
            End Try
            CheckAgendaRibbonButtons(AgendaTree.SelectedNode, SelectedAgendaNode)
        End If
    End Sub

    ''' <summary>
    ''' Moves the selected node one place down; otherwise the same sequence as the move-up handler.
    ''' </summary>
    Private Sub AgendaSortMoveDownGartaNiaRibbonButton_Click(sender As Object, e As EventArgs) Handles AgendaSortMoveDownGartaNiaRibbonButton.Click
        If SelectedAgendaNode IsNot Nothing Then
            IgnoreAgendaCheckRibbonButtons = True
            Try
                Dim fNodeBase As NodeBase = SelectedAgendaNode
                Folder.SortMoveDown(GartaNia.Client.Common.MyApplication.Provider, fNodeBase.NodeType, fNodeBase.Id)
                RefreshAfterChengeSorting(fNodeBase)
            Finally
                IgnoreAgendaCheckRibbonButtons = False
            End Try
            CheckAgendaRibbonButtons(AgendaTree.SelectedNode, SelectedAgendaNode)
        End If
    End Sub

    ''' <summary>
    ''' The form is set invisible before ShowDialog, because ShowDialog cannot open a form that is
    ''' already visible. It is disposed explicitly, since a form shown modally is not disposed when
    ''' it closes. Afterwards the meeting is reloaded in the editor if the editor is open; otherwise
    ''' only its list entry is refreshed.
    ''' </summary>
    Private Sub AgendaMeetingModeButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaMeetingModeButtonItem.Click
        If AgendaExplorer.SelectedMeeting IsNot Nothing Then
            Dim modeForm As New Agenda.AgendaMeetingModeForm(AgendaExplorer.SelectedMeeting) With {.Visible = False}
            modeForm.ShowDialog(Me)
            modeForm.Dispose()

            If AgendaExplorer.IsMeetingEditorActive Then
                AgendaExplorer.ReloadEditedMetting()
            Else
                AgendaExplorer.RefreshItem(AgendaExplorer.SelectedMeeting.AgendaMeetingId, NodeType.AgendaMeeting, False)
            End If
            CheckAgendaRibbonButtons(AgendaTree.SelectedNode, SelectedAgendaNode)
        End If
    End Sub

    Private Sub AgendaItemCreateButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaItemCreateButtonItem.Click
        ' Assumes a selected tree node whose Tag is a NodeBase. The new item is added under that
        ' node with the AddToDictionaryDualNode job.
        Dim fNodeBase As NodeBase = DirectCast(AgendaTree.SelectedNode.Tag, NodeBase)
        Dim fAction As New Client.ActionModel.DocumentAction(Nothing)
        fAction.Job = Enums.Job.AddToDictionaryDualNode
        fAction.Id = fNodeBase.Id
        fAction.Type = fNodeBase.NodeType
        fAction.Name = fNodeBase.Name
        fAction.ParentId = fNodeBase.Parent
        fAction.ParentType = fNodeBase.ParentNodeType

        If fNodeBase.NodeType = NodeType.AgendaItem AndAlso AgendaExplorer.SelectedMeeting IsNot Nothing Then
            'When adding new item to existing meeting we need to add the meetingId
            fAction.UserDefinedTag = AgendaExplorer.SelectedMeeting.AgendaMeetingId.ToString
        End If

        fAction.Tree = AgendaTree
        fAction.Explorer = AgendaExplorer
        fAction.OpenerType = Client.ActionModel.Action.OpenerType.TreeView

        Dim fMainAction As New Client.ActionModel.Action(fAction)
        fMainAction.Execute()

    End Sub

    Private Sub AgendaItemCheckOutButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaItemCheckOutButtonItem.Click
        PerformAgendaItemAction(Enums.Job.AgendaItemCheckOut)
    End Sub

    Private Sub AgendaItemCheckInButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaItemCheckInButtonItem.Click
        PerformAgendaItemAction(Enums.Job.AgendaItemCheckIn)
    End Sub

    Private Sub AgendaItemUndoCheckOutButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaItemUndoCheckOutButtonItem.Click

        ' If the item is checked out to the current user, this is an ordinary undo. If it is
        ' checked out to anyone else, the forced undo job is used instead.
        If AgendaExplorer.SelectedAgendaItem IsNot Nothing Then
            Dim job As Enums.Job
            If AgendaExplorer.SelectedAgendaItem.CheckedOutToUserId = My.MyApplication.Provider.UserId Then
                job = Enums.Job.AgendaItemUndoCheckOut
            Else
                job = Enums.Job.AgendaItemForceUndoCheckOut
            End If
            PerformAgendaItemAction(job)
        End If
    End Sub

    Private Sub AgendaMeetingButtonItem_Click(sender As Object, e As EventArgs) Handles _
        AgendaMeetingCreateButtonItem.Click,
        AgendaMeetingPresenceButtonItem.Click,
        AgendaMeetingGetFixedItemsButtonItem.Click,
        AgendaLockAgendaButtonItem.Click,
        AgendaGenerateAgendaButtonItem.Click,
        AgendaGenerateAppendixButtonItem.Click,
        AgendaStartMeetingButtonItem.Click,
        AgendaGenerateMinutesButtonItem.Click,
        AgendaGenerateProformaAgendaButtonItem.Click,
        AgendaGenerateProformaAppendixButtonItem.Click,
        AgendaGenerateProformaMinutesButtonItem.Click,
        AgendaUnlockAgendaGartaNiaRibbonButton.Click,
        AgendaJournalizeDecisionsButtonItem.Click,
        AgendaPublishButtonItem.Click

        ' One handler serves every meeting button. Each button carries its own Job, so sender must
        ' be a GartaNiaRibbonButton.
        PerformMeetingAction(DirectCast(sender, GartaNiaRibbonButton).Job)
    End Sub

    ''' <summary>
    ''' The action comes from GetNewModelAction for the given job. ParentId requires a selected node
    ''' in the explorer's tree. Id is overwritten only when a meeting is selected; for example,
    ''' creating a meeting with none selected keeps whatever Id the new action had. Type is always
    ''' AgendaMeeting.
    ''' </summary>
    Private Sub PerformMeetingAction(job As Enums.Job)
        Dim fAction As ActionModel.ActionBase = GetNewModelAction(job)
        fAction.Job = job
        fAction.ParentId = AgendaExplorer.AgendaTree.SelectedNodeBase.Parent  'Added for meeting check-ups, because Meetings are updated by parentId under the hood
        If AgendaExplorer.SelectedMeeting IsNot Nothing Then
            fAction.Id = AgendaExplorer.SelectedMeeting.AgendaMeetingId
        End If
        fAction.Tree = AgendaTree
        fAction.Explorer = AgendaExplorer
        fAction.OpenerType = Client.ActionModel.Action.OpenerType.RibbonButton
        fAction.Type = Enums.NodeType.AgendaMeeting
        Dim fMainAction As New Client.ActionModel.Action(fAction)
        fMainAction.Execute()
    End Sub

    Private Sub AgendaFunctionsPropertiesButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaFunctionsPropertiesButtonItem.Click
        ' The button's current Job picks the route to item, folder, committee or meeting. Any
        ' other Job value does nothing.
        Select Case AgendaFunctionsPropertiesButtonItem.Job
            Case Enums.Job.AgendaItemProperties
                PerformAgendaItemAction(AgendaFunctionsPropertiesButtonItem.Job)
            Case Enums.Job.AgendaFolderProperties
                PerformAgendaFolderAction(AgendaFunctionsPropertiesButtonItem.Job)
            Case Enums.Job.AgendaCommitteeProperties
                PerformAgendaCommitteeAction(AgendaFunctionsPropertiesButtonItem.Job)
            Case Enums.Job.AgendaMeetingProperties
                PerformMeetingAction(AgendaFunctionsPropertiesButtonItem.Job)
        End Select
    End Sub

    Private Sub AgendaFunctionsDeleteButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaFunctionsDeleteButtonItem.Click
        Select Case AgendaFunctionsDeleteButtonItem.Job
            ' Deleting either a dictionary dual node or a reference node goes through the
            ' agenda-item path, so it acts on the explorer's selected agenda item.
            Case Enums.Job.DeleteDictionaryDualNode, Enums.Job.DeleteDictionaryReferenceNode
                PerformAgendaItemAction(AgendaFunctionsDeleteButtonItem.Job)
            Case Enums.Job.AgendaDeleteMeeting
                PerformMeetingAction(AgendaFunctionsDeleteButtonItem.Job)
            Case Enums.Job.AgendaDeleteCommittee
                PerformAgendaCommitteeAction(AgendaFunctionsDeleteButtonItem.Job)
            Case Enums.Job.AgendaDeleteFolder
                PerformAgendaFolderAction(AgendaFunctionsDeleteButtonItem.Job)
        End Select
    End Sub

    Private Sub AgendaFunctionsMoveButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaFunctionsMoveButtonItem.Click
        ' Only the folder and committee moves are handled; any other Job is ignored.
        Select Case AgendaFunctionsMoveButtonItem.Job
            Case Enums.Job.AgendaMoveFolder
                PerformAgendaFolderAction(AgendaFunctionsMoveButtonItem.Job)
            Case Enums.Job.AgendaMoveCommittee
                PerformAgendaCommitteeAction(AgendaFunctionsMoveButtonItem.Job)
        End Select
    End Sub


    Private Sub AgendaFunctionsRefreshButtonItem_Click(sender As Object, e As EventArgs) Handles AgendaFunctionsRefreshButtonItem.Click
        ' With tree focus, the selected node's children are reloaded from the watcher. Otherwise
        ' the explorer list is refreshed, even when the tree has no selection.
        If AgendaTree.Focused Then
            If AgendaTree.SelectedNodeBase IsNot Nothing Then
                GartaniaTreeNodeWatcher.Instance.RefreshChildren(AgendaTree.SelectedNodeBase.Id,
                                                             AgendaTree.SelectedNodeBase.NodeType,
                                                             AgendaTree, True, Nothing, True, 0, Nothing, -1L, True)
            End If
        Else
            AgendaExplorer.RefreshList()
        End If
    End Sub

    ''' <summary>
    ''' Reloads the children of the moved node's parent and then restores the selection. If the
    ''' explorer had focus, the tree gets back its previous selection and the explorer selects the
    ''' moved object. For example, moving an item inside the explorer while the tree shows folder F
    ''' keeps F selected in the tree. Otherwise the moved node itself is selected in the tree.
    ''' </summary>
    Private Sub RefreshAfterChengeSorting(selectedNode As NodeBase)
        If selectedNode IsNot Nothing Then
            ' True when the tree is not focused, meaning the explorer had focus before the
            ' refresh.
            Dim formerFocused As Boolean = Not AgendaTree.Focused
            Dim fSelectedObject As NodeBase = AgendaTree.SelectedNodeBase
            GartaniaTreeNodeWatcher.Instance.RefreshChildren(selectedNode.Parent, selectedNode.ParentNodeType,
                                                             AgendaTree, True, Nothing, True, 0, Nothing, -1L, True)
            If formerFocused AndAlso fSelectedObject IsNot Nothing Then
                GartaniaTreeNodeWatcher.Instance.SelectNode(fSelectedObject.Id, fSelectedObject.NodeType, AgendaTree, Nothing, True)
                AgendaExplorer.SelectAgendaObject(selectedNode)
            Else
                GartaniaTreeNodeWatcher.Instance.SelectNode(selectedNode.Id, selectedNode.NodeType, AgendaTree, Nothing, True)
            End If
        End If
    End Sub

    'job diteto tulee määrittää omassa byref ActionBase osassa
    Private Sub FillActionBaseForFolder(ByRef actionBase As ActionModel.ActionBase)
        ' Copies the selected folder's identity, parent and name into the action. When no folder
        ' is selected, the action is left unchanged.
        If SelectedAgendaFolder IsNot Nothing Then
            actionBase.Id = SelectedAgendaFolder.Id
            actionBase.ParentId = SelectedAgendaFolder.Parent
            actionBase.Type = SelectedAgendaFolder.NodeType
            actionBase.ParentType = SelectedAgendaFolder.ParentNodeType
            actionBase.Name = SelectedAgendaFolder.Name
            actionBase.Tree = AgendaTree
            actionBase.Explorer = AgendaExplorer
            If AgendaTree.Focused Then
                actionBase.OpenerType = Client.ActionModel.Action.OpenerType.TreeView
            Else
                actionBase.OpenerType = Client.ActionModel.Action.OpenerType.RibbonButton
            End If
        End If
    End Sub

    Private Function PerformAgendaFolderAction(job As Enums.Job) As DialogResult
        ' Returns Cancel without executing when no folder is selected; otherwise returns the
        ' result of Execute.
        If SelectedAgendaFolder Is Nothing Then Return DialogResult.Cancel
        Dim fAction As New ActionModel.AgendaAction
        fAction.Job = job
        ' The DirectCast expression is passed ByRef as a temporary reference. Property writes
        ' still reach fAction, because it is a class instance, but reassigning the parameter would
        ' not.
        FillActionBaseForFolder(DirectCast(fAction, ActionModel.ActionBase))
        Return New Client.ActionModel.Action(fAction).Execute

    End Function

    'job diteto tulee määrittää omassa byref ActionBase osassa
    Private Sub FillActionBaseForCommittee(ByRef actionBase As ActionModel.ActionBase)
        ' The same as the folder fill, but driven by SelectedAgendaCommittee.
        If SelectedAgendaCommittee IsNot Nothing Then
            actionBase.Id = SelectedAgendaCommittee.Id
            actionBase.ParentId = SelectedAgendaCommittee.Parent
            actionBase.Type = SelectedAgendaCommittee.NodeType
            actionBase.ParentType = SelectedAgendaCommittee.ParentNodeType
            actionBase.Name = SelectedAgendaCommittee.Name
            actionBase.Tree = AgendaTree
            actionBase.Explorer = AgendaExplorer
            If AgendaTree.Focused Then
                actionBase.OpenerType = Client.ActionModel.Action.OpenerType.TreeView
            Else
                actionBase.OpenerType = Client.ActionModel.Action.OpenerType.RibbonButton
            End If
        End If
    End Sub

    Private Function PerformAgendaCommitteeAction(job As Enums.Job) As DialogResult
        ' Returns Cancel without executing when the selection is not a committee.
        If SelectedAgendaCommittee Is Nothing Then Return DialogResult.Cancel

        Dim fAction As New ActionModel.AgendaAction
        fAction.Job = job
        FillActionBaseForCommittee(DirectCast(fAction, ActionModel.ActionBase))

        Return New Client.ActionModel.Action(fAction).Execute

    End Function

    'job diteto tulee määrittää omassa byref ActionBase osassa
    Private Sub FillActionBaseForAgendaItem(ByRef actionBase As ActionModel.ActionBase)
        ' Type is always Document here, not an agenda node type. Parent and title come from the
        ' explorer's selected agenda item, and OpenerType is always RibbonButton.
        If AgendaExplorer.SelectedAgendaItem IsNot Nothing Then
            actionBase.Id = AgendaExplorer.SelectedAgendaItem.Id
            actionBase.Type = Enums.NodeType.Document
            actionBase.ParentId = AgendaExplorer.SelectedAgendaItem.ParentId
            actionBase.ParentType = AgendaExplorer.SelectedAgendaItem.ParentType
            actionBase.Name = AgendaExplorer.SelectedAgendaItem.Title
            actionBase.Tree = AgendaTree
            actionBase.Explorer = AgendaExplorer
            actionBase.OpenerType = Client.ActionModel.Action.OpenerType.RibbonButton
        End If
    End Sub

    Private Sub PerformAgendaItemAction(job As Enums.Job)

        ' Does nothing when there is no explorer or it has no selected agenda item.
        If AgendaExplorer IsNot Nothing AndAlso AgendaExplorer.SelectedAgendaItem IsNot Nothing Then

            Dim fAction As New ActionModel.DocumentAction(Nothing)
            fAction.Job = job
            FillActionBaseForAgendaItem(DirectCast(fAction, ActionModel.ActionBase))
            Dim fMainAction As New Client.ActionModel.Action(fAction)
            fMainAction.Execute()
        End If

    End Sub
End Class
End Namespace

' Decides which agenda ribbon buttons are enabled for the current selection in the agenda tree or
' the agenda explorer grid. CheckAgendaRibbonButtons is the entry point: it first disables every
' agenda button group, then re-enables groups by node type through the Check… and
' EnableButtonsFor… helpers, and finally relays out the agenda ribbon panel. Button availability
' comes from admin permission, sibling position in the tree or row position in the grid, and the
' AgendaFunctions job checks. Those job checks read each button's Job, so a Job must be assigned
' before its button is evaluated. The create buttons are decided last from AgendaTree's own
' selection.
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.AddInBar
Imports GartaNia.Client.UserInterface.Uploadbar
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.StatusBar
Imports GartaNia.Client.UserInterface.Components

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

#Region " Constructor, LoadForm, UnloadForm "

#Region " Declarations "

#End Region

#End Region

#Region " Methods "

    ''' <summary>
    ''' Starts from a fully disabled state so no enabled flag survives from the previous selection;
    ''' every later step only switches buttons on or off for the new node.
    ''' </summary>
    Private Sub CheckAgendaRibbonButtons(ByVal treeNode As Node, ByVal selectedNode As NodeBase)
        ' Lets callers suppress recomputation while the flag is set; the buttons then keep their
        ' current states.
        If IgnoreAgendaCheckRibbonButtons Then Exit Sub

        AgendaItemRibbonBar.Enabled = False
        AgendaMeetingRibbonBar.Enabled = False

        DisableCreateButons()
        DisableAgendaButtons()
        DisableAgendaItemRibbonButtons()
        DisableAgendaFunctionsRibbonButtons()

        ' treeNode drives the per-type branch below, while selectedNode drives the
        ' committee/folder sort buttons further down; the two are checked independently and may
        ' refer to different nodes.
        If treeNode IsNot Nothing AndAlso treeNode.Tag IsNot Nothing AndAlso TypeOf (treeNode.Tag) Is NodeBase Then

            Dim tmpNodeBase As NodeBase = CType(treeNode.Tag, NodeBase)
            Select Case tmpNodeBase.NodeType

                ' The agenda root only gets the sort-by-name rule; its add buttons are decided
                ' later by CheckAgendaCreateRibbonButtons.
                Case NodeType.VirtualNode
                    If CType(tmpNodeBase, VirtualNode).VirtualNodeType = VirtualNodeType.Agenda Then
                        EnableButtonsForRoot()
                    End If

                    ' Returning here leaves every button disabled and skips the panel
                    ' recalculation at the end of this method.
                    If CType(tmpNodeBase, VirtualNode).VirtualNodeType = VirtualNodeType.HiddenAgendaArea Then
                        Exit Sub
                    End If

                ' Meeting nodes get both the meeting management bar and the agenda item bar
                ' evaluated.
                Case NodeType.AgendaMeeting
                    DisableAgendaButtons()
                    CheckAgendaMeetingManagmentButtons(treeNode)
                    CheckAgendaItemRibbonButtons(tmpNodeBase)

                ' Items, participants, decisions and item files only need the agenda item bar; the
                ' meeting bar stays disabled from the reset above.
                Case NodeType.AgendaItem, NodeType.AgendaParticipant, NodeType.AgendaDecision, NodeType.AgendaItemFile
                    DisableAgendaButtons()
                    CheckAgendaItemRibbonButtons(tmpNodeBase)

                Case NodeType.AgendaCommittee
                    ' A committee under the hidden agenda area ends the check early, leaving all
                    ' buttons disabled and the panel not recalculated.
                    If tmpNodeBase.ParentNodeType = NodeType.VirtualNode AndAlso tmpNodeBase.Parent = VirtualNodeType.HiddenAgendaArea Then
                        Exit Sub
                    End If
                Case Else

            End Select

        End If

        ' Committee sort buttons are set only for committees that are not agenda publishing nodes;
        ' a publishing committee keeps the sort buttons disabled.
        If selectedNode IsNot Nothing AndAlso selectedNode.NodeType = NodeType.AgendaCommittee Then
            If (Not CType(selectedNode, AgendaCommitteeNode).IsAgendaPublishingNode) Then
                EnableButtonsForCommittee(treeNode, selectedNode)
            End If
        ElseIf selectedNode IsNot Nothing AndAlso selectedNode.NodeType = NodeType.AgendaFolder Then
            EnableButtonsForFolder(treeNode, selectedNode)
        End If

        ' When a published node is selected, delete, move, properties and refresh all stay
        ' disabled from DisableAgendaFunctionsRibbonButtons.
        If Not AgendaPublishedNodeSelected Then
            CheckAgendaFunctionsRibbonButtons(treeNode, selectedNode)
        End If

        ' Runs after the per-type logic because it resets and recomputes both add buttons from
        ' AgendaTree's selection, overriding anything set for them earlier.
        CheckAgendaCreateRibbonButtons()

        ' Lays out the agenda ribbon panel again once all enabled states are final.
        RecalcRibbonPanel(AgendaRibbonPanel, Nothing, True, False, True)

    End Sub

    ''' <summary>
    ''' Covers the four creation buttons across the folder, committee, meeting and item groups; each
    ''' is re-enabled only by its own check.
    ''' </summary>
    Private Sub DisableCreateButons()
        AgendaFolderAddGartaNiaRibbonButton.Enabled = False
        AgendaCommitteeAddGartaNiaRibbonButton.Enabled = False

        AgendaMeetingCreateButtonItem.Enabled = False
        AgendaItemCreateButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Ignores the caller's arguments and reads the selection straight from AgendaTree, so add
    ''' buttons depend on the tree even when the grid has focus.
    ''' </summary>
    Private Sub CheckAgendaCreateRibbonButtons()
        AgendaFolderAddGartaNiaRibbonButton.Enabled = False
        AgendaCommitteeAddGartaNiaRibbonButton.Enabled = False

        Dim treeNode As NodeBase = AgendaTree.SelectedNodeBase

        If treeNode IsNot Nothing Then
            Select Case treeNode.NodeType

                Case NodeType.AgendaFolder, NodeType.VirtualNode
                    ' Of the virtual nodes, only the agenda root (Agenda, the root LoadTreeRoot makes) allows adding. Any other
                    ' virtual node leaves both add buttons disabled.
                    If treeNode.NodeType = NodeType.AgendaFolder Or (treeNode.NodeType = NodeType.VirtualNode AndAlso
                            CType(treeNode, VirtualNode).VirtualNodeType = VirtualNodeType.Agenda) Then

                        ' Only admin permission gates adding; folders and the agenda root allow
                        ' both a subfolder and a committee.
                        AgendaFolderAddGartaNiaRibbonButton.Enabled = HasAgendaAdminPermission()
                        AgendaCommitteeAddGartaNiaRibbonButton.Enabled = HasAgendaAdminPermission()
                    End If
            End Select
        End If

    End Sub

    ''' <summary>
    ''' CurrentObjectType chooses which job each shared button (delete, move, properties) carries.
    ''' The Job is assigned before enabling because the availability helpers read button.Job.
    ''' </summary>
    Private Sub CheckAgendaFunctionsRibbonButtons(ByVal treeNode As Node, ByVal selectedNode As NodeBase)

        Select Case CurrentObjectType
            Case AgendaObjectType.Folder
                If treeNode IsNot Nothing Then
                    AgendaFunctionsDeleteButtonItem.Job = Job.BtnDeleteAgendaFolder
                    ' A folder can be deleted only when it has no children and the user is an
                    ' agenda admin.
                    AgendaFunctionsDeleteButtonItem.Enabled = treeNode IsNot Nothing AndAlso
                        (Not selectedNode.HasChildren) AndAlso HasAgendaAdminPermission()

                    AgendaFunctionsMoveButtonItem.Job = Job.BtnMoveAgendaFolder
                    AgendaFunctionsMoveButtonItem.Enabled = HasAgendaAdminPermission()

                    AgendaFunctionsPropertiesButtonItem.Job = Job.BtnAgendaFolderProperties
                    AgendaFunctionsPropertiesButtonItem.Enabled = HasAgendaAdminPermission()
                End If

            Case AgendaObjectType.Committee
                ' TryCast yields Nothing when the selection is not a committee node;
                ' CheckAgendaCommitteeButtons then evaluates the job against a newly created
                ' committee instead.
                AgendaFunctionsDeleteButtonItem.Job = Job.AgendaDeleteCommittee
                CheckAgendaCommitteeButtons(AgendaFunctionsDeleteButtonItem, TryCast(selectedNode, AgendaCommitteeNode))

                AgendaFunctionsPropertiesButtonItem.Job = Job.AgendaCommitteeProperties
                CheckAgendaCommitteeButtons(AgendaFunctionsPropertiesButtonItem, TryCast(selectedNode, AgendaCommitteeNode))

                AgendaFunctionsMoveButtonItem.Job = Job.AgendaMoveCommittee
                CheckAgendaCommitteeButtons(AgendaFunctionsMoveButtonItem, TryCast(selectedNode, AgendaCommitteeNode))

            Case AgendaObjectType.Meeting

                Dim meeting As AgendaMeeting = AgendaExplorer.SelectedMeeting
                ' Stays 0 when the tree node's parent is not a committee; it is only used by
                ' SetAgendaButtonState when no meeting is selected.
                Dim committeeId As Integer = 0
                If treeNode IsNot Nothing AndAlso (treeNode.Parent IsNot Nothing) AndAlso treeNode.Parent.Tag IsNot Nothing AndAlso
                            (TypeOf (treeNode.Parent.Tag) Is AgendaCommitteeNode) Then
                    committeeId = (DirectCast(treeNode.Parent.Tag, AgendaCommitteeNode)).Id
                End If

                AgendaFunctionsDeleteButtonItem.Job = Job.BtnDeleteAgendaMeeting
                SetAgendaButtonState(AgendaFunctionsDeleteButtonItem, meeting, committeeId)

                AgendaFunctionsPropertiesButtonItem.Job = Job.BtnAgendaMeetingProps
                SetAgendaButtonState(AgendaFunctionsPropertiesButtonItem, meeting, committeeId)

            Case AgendaObjectType.AgendaItem, AgendaObjectType.AgendaItemFile
                'select first an object type then a multiple selection

                AgendaFunctionsPropertiesButtonItem.Job = Job.AgendaItemProperties
                ' Properties need exactly one selected item, so any multiple selection disables
                ' it.
                AgendaFunctionsPropertiesButtonItem.Enabled = (Not AgendaExplorer.MultipleSelectionExists) AndAlso CanViewPropertiesOfAgendaItem(AgendaExplorer.SelectedAgendaItem)

                ' Multiple and single selections use different delete jobs and different
                ' permission checks (plural list versus single item).
                If AgendaExplorer.MultipleSelectionExists Then
                    AgendaFunctionsDeleteButtonItem.Job = Job.DeleteDictionaryReferenceNode
                    AgendaFunctionsDeleteButtonItem.Enabled = CanDeleteAgendaItems(AgendaExplorer.SelectedAgendaItems)
                Else
                    AgendaFunctionsDeleteButtonItem.Job = Job.DeleteDictionaryDualNode
                    AgendaFunctionsDeleteButtonItem.Enabled = CanDeleteAgendaItem(AgendaExplorer.SelectedAgendaItem)
                End If
        End Select

        ' Refresh is enabled whenever this method runs, whatever the object type; it stays
        ' disabled only when the method is skipped.
        AgendaFunctionsRefreshButtonItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears the jobs as well as the enabled flags so no job assigned by
    ''' CheckAgendaFunctionsRibbonButtons for a previous selection remains on these buttons.
    ''' </summary>
    Private Sub DisableAgendaFunctionsRibbonButtons()
        AgendaFunctionsDeleteButtonItem.Job = CType(-1, Job)
        AgendaFunctionsPropertiesButtonItem.Enabled = False
        AgendaFunctionsPropertiesButtonItem.Job = CType(-1, Job)
        AgendaFunctionsDeleteButtonItem.Enabled = False
        AgendaFunctionsMoveButtonItem.Job = CType(-1, Job)
        AgendaFunctionsMoveButtonItem.Enabled = False

        AgendaFunctionsRefreshButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables the item bar, then decides create from the node and the check-out family from the
    ''' explorer's selected item.
    ''' </summary>
    Private Sub CheckAgendaItemRibbonButtons(ByVal selectedNode As NodeBase)
        AgendaItemRibbonBar.Enabled = True

        AgendaItemCreateButtonItem.Enabled = CanCreateAgendaItem(selectedNode)

        ' Check-out, check-in and undo check-out act on one item only; with several rows selected
        ' all three are disabled.
        If AgendaExplorer.MultipleSelectionExists = False Then
            AgendaItemCheckOutButtonItem.Enabled = CanEditAgendaItem(AgendaExplorer.SelectedAgendaItem)
            AgendaItemCheckInButtonItem.Enabled = CanCheckInAgendaItem(AgendaExplorer.SelectedAgendaItem)
            AgendaItemUndoCheckOutButtonItem.Enabled = CanUndoCheckOutForAgendaItem(AgendaExplorer.SelectedAgendaItem)
        Else
            AgendaItemCheckOutButtonItem.Enabled = False
            AgendaItemCheckInButtonItem.Enabled = False
            AgendaItemUndoCheckOutButtonItem.Enabled = False
        End If
    End Sub

    Private Sub DisableAgendaItemRibbonButtons()
        AgendaItemCreateButtonItem.Enabled = False
        AgendaItemCheckOutButtonItem.Enabled = False
        AgendaItemCheckInButtonItem.Enabled = False
        AgendaItemUndoCheckOutButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Covers the add, sort and meeting-management buttons. The meeting and item branches call it
    ''' again after the entry-point reset.
    ''' </summary>
    Private Sub DisableAgendaButtons()
        AgendaFolderAddGartaNiaRibbonButton.Enabled = False
        AgendaCommitteeAddGartaNiaRibbonButton.Enabled = False
        AgendaSortByNameGartaNiaRibbonButton.Enabled = False
        AgendaSortMoveUpGartaNiaRibbonButton.Enabled = False
        AgendaSortMoveDownGartaNiaRibbonButton.Enabled = False

        AgendaLockAgendaButtonItem.Enabled = False
        AgendaGenerateCommonButtonItem.Enabled = False
        AgendaGenerateAgendaButtonItem.Enabled = False
        AgendaGenerateAppendixButtonItem.Enabled = False
        AgendaGenerateMinutesButtonItem.Enabled = False
        AgendaGenerateProformaAgendaButtonItem.Enabled = False
        AgendaGenerateProformaAppendixButtonItem.Enabled = False
        AgendaGenerateProformaMinutesButtonItem.Enabled = False
        AgendaStartMeetingButtonItem.Enabled = False
        AgendaUnlockAgendaGartaNiaRibbonButton.Enabled = False
        AgendaMeetingGetFixedItemsButtonItem.Enabled = False
        AgendaJournalizeDecisionsButtonItem.Enabled = False
        AgendaPublishButtonItem.Enabled = False
    End Sub

    ''' <summary>
    ''' At the agenda root only sort-by-name is possible, and only for admins; move up/down stay
    ''' off.
    ''' </summary>
    Private Sub EnableButtonsForRoot()
        AgendaSortByNameGartaNiaRibbonButton.Enabled = HasAgendaAdminPermission()
        AgendaSortMoveUpGartaNiaRibbonButton.Enabled = False
        AgendaSortMoveDownGartaNiaRibbonButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Sort state comes from tree siblings when the tree has focus, otherwise from the explorer
    ''' grid's selected row position.
    ''' </summary>
    Private Sub EnableButtonsForFolder(ByVal treeNode As Node, ByVal folderNode As NodeBase)
        ' CheckAgendaRibbonButtons only calls this for AgendaFolder nodes, so from that path it is
        ' true.
        Dim folderIsSelected As Boolean = (folderNode.NodeType = NodeType.AgendaFolder)
        If folderNode IsNot Nothing Then
            If AgendaTree.Focused AndAlso treeNode IsNot Nothing Then
                ' Sorting by name needs children to sort and is offered only from the focused
                ' tree.
                AgendaSortByNameGartaNiaRibbonButton.Enabled = treeNode.HasChildNodes AndAlso HasAgendaAdminPermission()
                ' Move up needs a previous sibling and move down a next sibling, both for admins
                ' only.
                AgendaSortMoveUpGartaNiaRibbonButton.Enabled = folderIsSelected AndAlso treeNode.PrevNode IsNot Nothing AndAlso HasAgendaAdminPermission()
                AgendaSortMoveDownGartaNiaRibbonButton.Enabled = folderIsSelected AndAlso treeNode.NextNode IsNot Nothing AndAlso HasAgendaAdminPermission()
            Else
                AgendaSortByNameGartaNiaRibbonButton.Enabled = False
                If HasAgendaAdminPermission() Then
                    ' Grid position bounds the moves. With 5 rows: index 0 gives up off and down
                    ' on (0 < 4); index 4 gives up on and down off (4 < 4 is false).
                    AgendaSortMoveUpGartaNiaRibbonButton.Enabled = folderIsSelected AndAlso AgendaExplorer.SelectedRowIndex > 0
                    AgendaSortMoveDownGartaNiaRibbonButton.Enabled = folderIsSelected AndAlso AgendaExplorer.SelectedRowIndex < (AgendaExplorer.RowsCount - 1)
                Else
                    AgendaSortMoveUpGartaNiaRibbonButton.Enabled = False
                    AgendaSortMoveDownGartaNiaRibbonButton.Enabled = False
                End If
            End If
        Else
            ' Without a folder node, the add and sort buttons are all disabled.
            AgendaFolderAddGartaNiaRibbonButton.Enabled = False
            AgendaCommitteeAddGartaNiaRibbonButton.Enabled = False
            AgendaSortByNameGartaNiaRibbonButton.Enabled = False
            AgendaSortMoveUpGartaNiaRibbonButton.Enabled = False
            AgendaSortMoveDownGartaNiaRibbonButton.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' For committees, adding another committee and sorting by name are never offered; only move
    ''' up/down can be enabled below.
    ''' </summary>
    Private Sub EnableButtonsForCommittee(ByVal treeNode As Node, ByVal committeeNode As NodeBase)
        AgendaCommitteeAddGartaNiaRibbonButton.Enabled = False
        AgendaSortMoveUpGartaNiaRibbonButton.Enabled = False
        AgendaSortMoveDownGartaNiaRibbonButton.Enabled = False
        AgendaSortByNameGartaNiaRibbonButton.Enabled = False

        If committeeNode IsNot Nothing Then

            If AgendaTree.Focused AndAlso treeNode IsNot Nothing Then
                ' Same sibling rule as for folders: a first child cannot move up and a last child
                ' cannot move down.
                AgendaSortMoveUpGartaNiaRibbonButton.Enabled = treeNode.PrevNode IsNot Nothing AndAlso HasAgendaAdminPermission()
                AgendaSortMoveDownGartaNiaRibbonButton.Enabled = treeNode.NextNode IsNot Nothing AndAlso HasAgendaAdminPermission()
            Else
                If HasAgendaAdminPermission() Then
                    ' Grid-based moves use the selected row index against RowsCount, as for
                    ' folders.
                    AgendaSortMoveUpGartaNiaRibbonButton.Enabled = AgendaExplorer.SelectedRowIndex > 0
                    AgendaSortMoveDownGartaNiaRibbonButton.Enabled = AgendaExplorer.SelectedRowIndex < AgendaExplorer.RowsCount - 1
                Else
                    AgendaSortMoveUpGartaNiaRibbonButton.Enabled = False
                    AgendaSortMoveDownGartaNiaRibbonButton.Enabled = False
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Enables a button from its current Job checked against the committee. With no committee node,
    ''' a committee created from MyApplication.Provider is evaluated, so the job check still gets an
    ''' object.
    ''' </summary>
    Private Sub CheckAgendaCommitteeButtons(ByVal button As GartaNiaRibbonButton, ByVal committeeNode As AgendaCommitteeNode)
        Dim committee As Global.GartaNia.Fundamentals.Model.Agenda.Committee
        If committeeNode Is Nothing Then
            committee = Global.GartaNia.Fundamentals.Model.Agenda.Committee.Create(MyApplication.Provider)
        Else
            committee = committeeNode.ConvertToAgendaCommittee()
        End If

        ' The result depends on button.Job, so callers must set Job before calling.
        button.Enabled = Functions.Agenda.AgendaFunctions.IsCommitteeJobAvailable(MyApplication.Provider, button.Job, committee)
    End Sub

    ''' <summary>
    ''' Resets every meeting management button, evaluates meeting creation, and evaluates the rest
    ''' only for a selected meeting outside tree focus or while the meeting editor is active.
    ''' </summary>
    Private Sub CheckAgendaMeetingManagmentButtons(ByVal treeNode As Node)
        AgendaMeetingRibbonBar.Enabled = True

        AgendaLockAgendaButtonItem.Enabled = False
        AgendaGenerateCommonButtonItem.Enabled = False
        AgendaGenerateAgendaButtonItem.Enabled = False
        AgendaGenerateAppendixButtonItem.Enabled = False
        AgendaGenerateMinutesButtonItem.Enabled = False
        AgendaGenerateProformaAgendaButtonItem.Enabled = False
        AgendaGenerateProformaAppendixButtonItem.Enabled = False
        AgendaGenerateProformaMinutesButtonItem.Enabled = False
        AgendaStartMeetingButtonItem.Enabled = False
        AgendaUnlockAgendaGartaNiaRibbonButton.Enabled = False
        AgendaMeetingCreateButtonItem.Enabled = False
        AgendaMeetingPresenceButtonItem.Enabled = False
        AgendaMeetingGetFixedItemsButtonItem.Enabled = False
        AgendaJournalizeDecisionsButtonItem.Enabled = False
        AgendaPublishButtonItem.Enabled = False
        AgendaMeetingModeButtonItem.Enabled = False

        Dim meeting As AgendaMeeting = AgendaExplorer.SelectedMeeting
        ' committeeNode stays Nothing and committeeId stays 0 when the parent node has no tag;
        ' PublishAllowed then returns False.
        Dim committeeNode As AgendaCommitteeNode
        Dim committeeId As Integer
        If treeNode.Parent.Tag IsNot Nothing Then
            committeeNode = CType(treeNode.Parent.Tag, AgendaCommitteeNode)
            committeeId = committeeNode.Id
        End If
        ' Creation is evaluated even without a selected meeting; SetAgendaButtonState then checks
        ' the job against committeeId.
        SetAgendaButtonState(AgendaMeetingCreateButtonItem, meeting, committeeId)

        ' When the tree has focus and the meeting editor is inactive, the buttons below keep the
        ' disabled state set above.
        If meeting IsNot Nothing AndAlso (Not treeNode.TreeControl.Focused OrElse AgendaExplorer.IsMeetingEditorActive) Then
            ' Called before the per-button state checks below.
            UpdateAgendaButtonActions(meeting)
            SetAgendaButtonState(AgendaMeetingModeButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaLockAgendaButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaGenerateAgendaButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaGenerateAppendixButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaStartMeetingButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaGenerateMinutesButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaGenerateProformaAgendaButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaGenerateProformaAppendixButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaGenerateProformaMinutesButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaUnlockAgendaGartaNiaRibbonButton, meeting, committeeId)

            ' The generate drop-down is enabled when any of its six generate entries is, e.g. only
            ' proforma minutes enabled still enables it.
            AgendaGenerateCommonButtonItem.Enabled = AgendaGenerateAgendaButtonItem.Enabled Or
               AgendaGenerateAppendixButtonItem.Enabled Or
               AgendaGenerateMinutesButtonItem.Enabled Or
               AgendaGenerateProformaAgendaButtonItem.Enabled Or
               AgendaGenerateProformaAppendixButtonItem.Enabled Or
               AgendaGenerateProformaMinutesButtonItem.Enabled

            SetAgendaButtonState(AgendaMeetingPresenceButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaMeetingGetFixedItemsButtonItem, meeting, committeeId)
            SetAgendaButtonState(AgendaJournalizeDecisionsButtonItem, meeting, committeeId)
            ' Publishing uses committee settings and licence modules from PublishAllowed, not the
            ' meeting job check.
            If PublishAllowed(meeting, committeeNode) Then
                AgendaPublishButtonItem.Enabled = True 'don't use SetAgendaButtonState here
            Else
                AgendaPublishButtonItem.Enabled = False
            End If

            ' While the meeting editor is active, create and presence are switched off even if the
            ' checks above enabled them.
            If AgendaExplorer.IsMeetingEditorActive Then
                AgendaMeetingCreateButtonItem.Enabled = False
                AgendaMeetingPresenceButtonItem.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Internal publishing needs only the committee flag. External publishing also needs its
    ''' licence module and a meeting year within the committee's range. First-agenda publishing
    ''' needs its own flag plus a licence module. Any one of the three is enough.
    ''' </summary>
    Private Function PublishAllowed(meeting As AgendaMeeting, committee As AgendaCommitteeNode) As Boolean
        If meeting Is Nothing OrElse committee Is Nothing Then Return False

        Dim externalPublishAllowed As Boolean = False
        If (committee.EnableExternalPublishing AndAlso MyApplication.License.HasModule(License.LicenseType.PublishAgendasExternal)) Then
            Dim currentYear As Integer = meeting.Start.Year
            ' Both bounds are inclusive: a meeting year equal to either ExternalPublishFromYear or
            ' ExternalPublishToYear passes.
            externalPublishAllowed = (committee.ExternalPublishFromYear <= currentYear AndAlso Not committee.ExternalPublishToYear < currentYear)
        End If

        Dim firstTimeInternalPublishAllowed As Boolean = False
        If committee.EnableFirstAgendaPublishing AndAlso
                MyApplication.License.HasModule(License.LicenseType.AgendaPublishToFirstAgenda) Then
            firstTimeInternalPublishAllowed = True
        End If

        Return committee.EnableInternalPublishing OrElse
            externalPublishAllowed OrElse
            firstTimeInternalPublishAllowed
    End Function

    ''' <summary>
    ''' Picks the job check by what is known: with a meeting the job is tested against that meeting,
    ''' otherwise against the committee id, which may be 0.
    ''' </summary>
    Private Sub SetAgendaButtonState(agendaButton As GartaNiaRibbonButton, ByVal meeting As AgendaMeeting, committeeId As Integer)
        If meeting Is Nothing Then
            agendaButton.Enabled = Functions.Agenda.AgendaFunctions.IsMeetingJobAvailable(
                                            MyApplication.Provider, agendaButton.Job, committeeId)
        Else
            agendaButton.Enabled = Functions.Agenda.AgendaFunctions.IsMeetingJobAvailable(
                                       MyApplication.Provider, agendaButton.Job, meeting)
        End If
    End Sub

#End Region

End Class
End Namespace

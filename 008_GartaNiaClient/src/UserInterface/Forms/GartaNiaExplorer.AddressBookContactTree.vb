' Handles the address book part of the explorer form: the letter mailing filter buttons, the
' contact tree and the contact group explorer grid. Tree selection and focus events update the
' explorer's focus state, icons and contents. Each of these events, like a grid selection change,
' hands a new ExecutingManager wrapping CheckABRibbonButtons to SetCheckABRibbonButtonsManager.
' The selection helpers find what is selected by checking the item grid first, then the root grid,
' then the tree, using either real focus or the focus type last recorded in the explorer. Ribbon
' actions build an ActionBase from the tree's selected node and run it through Action, and tree
' refresh requests go through RefreshContactExplorer.
Imports DevComponents.AdvTree
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.Forms.Base
Imports GartaNia.Client.UserInterface.Forms.ShellIntegration
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Fundamentals.DocumentPageItems
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.LetterMailing
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Schema
Imports GartaNia.Client.UserInterface.General.CacheHelperFunctions
Imports GartaNia.Fundamentals.Extensions.AdvTreeExtension
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.ActionModel

Imports GartaNia.Client.Operations

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable


#Region "AB"


    ''' <summary>
    ''' Only swaps the button icon to match its checked state and leaves the explorer's filter
    ''' untouched.
    ''' </summary>
    Private Sub ABFilterContactsWithoutAddressButtonItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ABFilterContactsWithoutAddressButtonItem.CheckedChanged
        If ABFilterContactsWithoutAddressButtonItem.Checked Then
            ABFilterContactsWithoutAddressButtonItem.Image = LettermailingFilter_CheckedIcon
        Else
            ABFilterContactsWithoutAddressButtonItem.Image = LettermailingFilter_UnCheckedIcon
        End If


    End Sub


    Private Sub ABFilterContactsWithoutPrimaryPersonButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ABFilterContactsWithoutPrimaryPersonButtonItem.Click
        ' The button is toggled by hand here, and its icon then follows through the CheckedChanged
        ' handler below.
        ABFilterContactsWithoutPrimaryPersonButtonItem.Checked = Not ABFilterContactsWithoutPrimaryPersonButtonItem.Checked

        ' With no explorer there is no filter to update, so the click only changes the button.
        If Not ContactGroupExplorer Is Nothing Then
            ' Rebuilds the whole filter from the flags already set in the explorer's
            ' LetterMailingFilter, read with a bitwise And and CBool, except for one argument,
            ' which is the negation of this button's new checked state.
            ContactGroupExplorer.LetterMailingFilter = LetterMailingList.GetFilter(CBool(ContactGroupExplorer.LetterMailingFilter And LettermailingFilter.ExcludeContactsWithoutAddress),
                                                                                   CBool(ContactGroupExplorer.LetterMailingFilter And LettermailingFilter.ExcludeContactsWithoutEmail),
                                                                                   Not ABFilterContactsWithoutPrimaryPersonButtonItem.Checked,
                                                                                   CBool(ContactGroupExplorer.LetterMailingFilter And LettermailingFilter.InvertSelection))
            ' The new filter value is only stored by the assignment above; this call is what
            ' applies it to the explorer's contents.
            ContactGroupExplorer.ApplyLetterMailingFilter()
        End If
    End Sub


    ''' <summary>
    ''' Keeps the icon in step with Checked, whether Checked was changed by the click handler above
    ''' or by other code.
    ''' </summary>
    Private Sub ABFilterContactsWithoutPrimaryPersonButtonItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ABFilterContactsWithoutPrimaryPersonButtonItem.CheckedChanged
        If ABFilterContactsWithoutPrimaryPersonButtonItem.Checked Then
            ABFilterContactsWithoutPrimaryPersonButtonItem.Image = LettermailingFilter_CheckedIcon
        Else
            ABFilterContactsWithoutPrimaryPersonButtonItem.Image = LettermailingFilter_UnCheckedIcon
        End If
    End Sub


    Private Sub ABFilterContactsWithoutEmailButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ABFilterContactsWithoutEmailButtonItem.Click

        ' Same toggle-then-rebuild pattern as the primary person button, with the negated checked
        ' state passed as the last GetFilter argument.
        ABFilterContactsWithoutEmailButtonItem.Checked = Not ABFilterContactsWithoutEmailButtonItem.Checked

        If Not ContactGroupExplorer Is Nothing Then
            ContactGroupExplorer.LetterMailingFilter = LetterMailingList.GetFilter(CBool(ContactGroupExplorer.LetterMailingFilter And LettermailingFilter.ExcludeContactsWithoutAddress),
                                                                                   CBool(ContactGroupExplorer.LetterMailingFilter And LettermailingFilter.ExcludeContactsWithoutEmail),
                                                                                   CBool(ContactGroupExplorer.LetterMailingFilter And LettermailingFilter.ExcludeContactsWithoutPrimaryPerson),
                                                                                   Not ABFilterContactsWithoutEmailButtonItem.Checked)
            ContactGroupExplorer.ApplyLetterMailingFilter()
        End If
    End Sub


    Private Sub ABFilterContactsWithoutEmailButtonItem_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ABFilterContactsWithoutEmailButtonItem.CheckedChanged
        If ABFilterContactsWithoutEmailButtonItem.Checked Then
            ABFilterContactsWithoutEmailButtonItem.Image = LettermailingFilter_CheckedIcon
        Else
            ABFilterContactsWithoutEmailButtonItem.Image = LettermailingFilter_UnCheckedIcon
        End If
    End Sub


    ''' <summary>
    ''' Each shortcut button passes only its own Job value; ExecuteContactAction works out the node
    ''' context from the tree selection.
    ''' </summary>
    Private Sub AB_SendShortcutToFileButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AB_SendShortcutToFileButtonItem.Click
        ExecuteContactAction(Job.AB_SendShortcutToFileButtonItem_Click)
    End Sub


    Private Sub AB_SendShortcutToEmailButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AB_SendShortcutToEmailButtonItem.Click
        ExecuteContactAction(Job.AB_SendShortcutToEmailButtonItem_Click)
    End Sub


    Private Sub AB_SendShortcutToClipboardButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AB_SendShortcutToClipboardButtonItem.Click
        ExecuteContactAction(Job.AB_SendShortcutToClipboardButtonItem_Click)
    End Sub

    Private Sub AB_SendShortcutToURLButtonItem_Click(sender As Object, e As EventArgs) Handles AB_SendShortcutToURLButtonItem.Click
        ExecuteContactAction(Job.AB_SendShortcutToURLButtonItem_Click)
    End Sub


    ''' <summary>
    ''' Builds a contact action for the node selected in ContactTree and runs it through Action.
    ''' Only NodeBase and SearchArguments tags are supported; any other tag throws.
    ''' </summary>
    Private Sub ExecuteContactAction(ByVal job As Job)
        Dim contactAct As ActionBase
        Dim lType As NodeType
        Dim lParentId As Integer
        Dim lParentType As NodeType

        If TypeOf ContactTree.SelectedNode.Tag Is NodeBase Then
            Dim lNodeBase As NodeBase = ContactTree.SelectedNode.Tag

            ' For a real tree node, the type and parent come straight from the node model.
            lType = lNodeBase.NodeType
            lParentId = lNodeBase.Parent
            lParentType = lNodeBase.ParentNodeType

        ElseIf TypeOf ContactTree.SelectedNode.Tag Is SearchArguments Then
            ' A search result node has no parent in the model, so it is described as a
            ' SearchCriteria node under ContactList with parent id 0.
            Dim SearchArguments As SearchArguments = ContactTree.SelectedNode.Tag

            lType = NodeType.SearchCriteria
            lParentId = 0
            lParentType = NodeType.ContactList

        Else
            Throw New Exception("Node is not implemented in ExecuteContactAction")
        End If


        'Otherwise the job is not enabled in ContactAction.GartaNiaEnableJob when user selects users from ContactIndividualList
        'containing both LetterMailingList and User

        If job > 10275000 AndAlso job < 10275999 Then

            ' Jobs in the open range 10275000 to 10275999 get a MixedObjectsAction, and all other
            ' jobs get a ContactAction.
            contactAct = New MixedObjectsAction

        Else

            contactAct = New ContactAction

        End If


        contactAct.Tree = ContactTree
        contactAct.Explorer = ContactGroupExplorer
        contactAct.OpenerType = Action.OpenerType.Nothing
        ' Id 0 and an empty Name are passed for every job. The action gets its context from Type,
        ' ParentId, ParentType and the Tree and Explorer references.
        contactAct.Id = 0
        contactAct.Type = lType
        contactAct.Name = String.Empty
        contactAct.ParentId = lParentId
        contactAct.ParentType = lParentType
        contactAct.Job = job

        Dim act As New Action(contactAct)
        act.Execute()


    End Sub


    Private Sub ContactTree_NodeDoubleClick(ByVal sender As Object, ByVal e As DevComponents.AdvTree.TreeNodeMouseEventArgs) Handles ContactTree.NodeDoubleClick
        ' Double-clicking a search criteria node runs the search in the open search form by
        ' clicking its Search button. Nothing happens when no search form has been opened yet,
        ' which is the case until a criteria node has been selected.
        If TypeOf e.Node.Tag Is SearchCriteriaNode Then
            If Not AddressBookSearchForm Is Nothing Then
                AddressBookSearchForm.AddressBookSearchFilterControl.SearchButton.PerformClick()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Event entry point. Selection changes are ignored while the address book is locked or while
    ''' the explorer manager has turned off responses to selection.
    ''' </summary>
    Private Sub ContactTree_AfterNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeEventArgs) Handles ContactTree.AfterNodeSelect
        If AB_IsLocked Then
            Exit Sub
        End If


        If Not MyApplication.ExplorerManager.RespondToSelect Then
            Exit Sub
        End If

        ContactTree_AfterNodeSelect(e.Node)

    End Sub
    ''' <summary>
    ''' Overload that holds the selection logic, so it can also be called with a node directly,
    ''' outside the tree event.
    ''' </summary>
    Private Sub ContactTree_AfterNodeSelect(ByVal node As DevComponents.AdvTree.Node)

        If node Is Nothing Then
            Return
        End If

        If node.Tag Is Nothing Then
            Return
        End If

        ' A MySignatures virtual node is refreshed without reloading the letters. When DnoExists
        ' and DNOProcessed are both True, this test fails and the node falls into the general
        ' branch below, where that same pair also forces a refresh.
        If TypeOf node.Tag Is VirtualNode AndAlso _
                CType(node.Tag, VirtualNode).VirtualNodeType = VirtualNodeType.MySignatures AndAlso _
                Not (DnoExists AndAlso DNOProcessed) Then
            RefreshContactExplorer(node, False, "Show&First&Letter")

        ElseIf TypeOf node.Tag Is SearchCriteriaNode Then

            'We have node which shows the search form instead of the explorer
            Dim SearchCriteriaId = CType(node.Tag, SearchCriteriaNode).Id
            ' A search criteria node opens the search form with ExecuteABSearch as its callback
            ' instead of refreshing the explorer. The returned form is kept so that a double-click
            ' on the node can trigger its search.
            AddressBookSearchForm = AddressBookSearchForm.OpenSearchForm(AddressOf ExecuteABSearch,
                                                                         SearchCriteriaId,
                                                                         True, False, "", Nothing)

        Else
            ' Icons are set from the selected contact type before any refresh, so they change even
            ' when AB_RefreshAllowed is False and no refresh follows.
            ContactGroupExplorer.SetIcons(ContactTree.GetSelectedContactType())
            SetABRibbonIcons(ContactTree.GetSelectedContactType())

            ' The explorer is refreshed only when refreshing is allowed, or when DnoExists and
            ' DNOProcessed are both True.
            If AB_RefreshAllowed OrElse (DnoExists AndAlso DNOProcessed) Then
                Try
                    'When explorer tree changes due to grouping we need to tell explorer to change his filter
                    ContactGroupExplorer.OnContactTreeAfterNodeSelectFlag = True

                    ' The grid data source is reset before RefreshContactExplorer fills the
                    ' explorer again.
                    ContactGroupExplorer.ItemsGridViewResetDataSource()

                    'when we open the group from parent group we need to show contacts, but if we change the list from Chooseform
                    'the contacts in new list can be not shown
                    'We change the list from chooseform and perform RefreshContactExplorer instead of ContactTree.SelectNode 
                    'when associated with process objet
                    'also when we run _ProcessAssociatedObjectsForm we set
                    ' Explorer.ShowedContactsC = Nothing in GartaNiaExplorerBaseClass.ProcessAssociatedObjects
                    Dim isSearchNode As Boolean = False
                    If Not node.Tag Is Nothing Then
                        If TypeOf node.Tag Is SearchArguments Then
                            isSearchNode = True
                        End If
                    End If
                    ' Search result nodes (SearchArguments tags) are refreshed without reloading
                    ' letters; all other nodes reload them. Each case jumps to the first letter.
                    RefreshContactExplorer(node, Not isSearchNode, "Show&First&Letter")
                Finally
                    ' Done in Finally so that the flag never stays True after a refresh that
                    ' throws.
                    ContactGroupExplorer.OnContactTreeAfterNodeSelectFlag = False
                End Try

            End If


            PlacePathSelectorAndViewBar()

        End If

        ' Reached for every non-empty node, whatever branch ran above. The Using block disposes
        ' the manager right after it has been handed over, and the string names this caller.
        Dim abdem = New ExecutingManager(AddressOf CheckABRibbonButtons, "GartaNiaExplorerAB.ContactTree.AfterNodeSelect")
        Using (abdem)
            SetCheckABRibbonButtonsManager(abdem)
        End Using

    End Sub

    Private Sub ContactTree_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ContactTree.GotFocus
        If Not ContactGroupExplorer Is Nothing Then
            ' Records the tree as the focused part, which AB_CurrentTypeOfFocus and
            ' GetSelectedObjects read later.
            ContactGroupExplorer.CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.ContactTree
            ContactGroupExplorer.SetIcons(ContactTree.GetSelectedContactType())
            SetABRibbonIcons(ContactTree.GetSelectedContactType())

            ' The debug flag is raised only while the ribbon button check is set up, and lowered
            ' right after.
            GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting = True
            Dim abdem = New ExecutingManager(AddressOf CheckABRibbonButtons, "GartaNiaExplorerAB.ContactTree.GotFocus")
            Using (abdem)
                SetCheckABRibbonButtonsManager(abdem)
            End Using
            GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting = False
        End If
    End Sub

    Private Sub ContactTree_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles ContactTree.LostFocus
        If Not ContactGroupExplorer Is Nothing AndAlso Not ContactTree Is Nothing Then
            ' ContactTreeLostFocus is one of the states GetSelectedObjects accepts for the tree,
            ' so the tree's node still counts as the selection after focus moves elsewhere, for
            ' example to the ribbon.
            ContactGroupExplorer.CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.ContactTreeLostFocus
            ContactGroupExplorer.SetIcons(ContactTree.GetSelectedContactType())
            SetABRibbonIcons(ContactTree.GetSelectedContactType())

            GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting = True
            Dim abdem = New ExecutingManager(AddressOf CheckABRibbonButtons, "GartaNiaExplorerAB.ContactTree.LostFocus")
            Using (abdem)
                SetCheckABRibbonButtonsManager(abdem)
            End Using
            GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting = False
        End If

    End Sub

    Private Sub ContactTree_NeedRefreshContacts(ByVal contactTypeId As Integer) Handles ContactTree.NeedRefreshContacts
        ' Keeps the letter the explorer is currently showing, and refreshes by contact type
        ' without reloading letters.
        Dim lSetCurrentChar As String = ContactGroupExplorer.CurrentChar
        RefreshContactExplorer(contactTypeId, False, Nothing, True, lSetCurrentChar)
    End Sub

    Private Sub ContactTree_NeedRefreshFoundContacts(ByVal SearchArguments As SearchArguments) Handles ContactTree.NeedRefreshFoundContacts
        ' Contact type -1 with findSearchResultNode True makes the lookup use the search arguments
        ' to find the result node.
        RefreshContactExplorer(-1, True, SearchArguments, False, "Show&First&Letter")
    End Sub


    Private Sub ContactGroupExplorer_AllowShowRelatedProjectsChanged(ByVal sender As Object, ByVal e As AllowShowRelatedProjectsChangedArgs) Handles ContactGroupExplorer.AllowShowRelatedProjectsChanged
        ' A button is enabled only when both the setting and the explorer allow it, and checked
        ' only when the explorer also requests it. For example, with the setting True and
        ' AllowShowProjects False, the projects button is disabled and unchecked whatever the
        ' request is.
        ABShowRelatedProjectsButtonItem.Enabled = e.SettingAllowRelatedProjects And e.AllowShowProjects
        ABShowRelatedProjectsButtonItem.Checked = ContactGroupExplorer.RequestShowRelatedProjects And e.SettingAllowRelatedProjects And e.AllowShowProjects

        ABShowRelatedDocumentsButtonItem.Enabled = e.SettingAllowRelatedDocuments And e.AllowShowDocuments
        ABShowRelatedDocumentsButtonItem.Checked = ContactGroupExplorer.RequestShowRelatedDocuments And e.SettingAllowRelatedDocuments And e.AllowShowDocuments
    End Sub

    Private Sub ContactGroupExplorer_RequestShowRelatedProjectsChanged(sender As Object, e As RequestShowRelatedProjectsChangedArgs) Handles ContactGroupExplorer.RequestShowRelatedProjectsChanged
        ABShowRelatedProjectsButtonItem.Checked = e.RequestShowRelatedProject
    End Sub

    Private Sub ContactGroupExplorer_RequestShowRelatedDocumentsChanged(sender As Object, e As RequestShowRelatedProjectsChangedArgs) Handles ContactGroupExplorer.RequestShowRelatedDocumentsChanged
        ' The documents event carries the same argument type as the projects event, so its value
        ' is read from RequestShowRelatedProject.
        ABShowRelatedDocumentsButtonItem.Checked = e.RequestShowRelatedProject
    End Sub


    Private Sub ContactGroupExplorer_SelectionChanged(sourceOfChanges As String) Handles ContactGroupExplorer.SelectionChanged
        Dim abdem = New ExecutingManager(AddressOf CheckABRibbonButtons, $"GartaNiaExplorerAB.ContactGroupExplorer.SelectionChanged {sourceOfChanges}")
        Using (abdem)
            SetCheckABRibbonButtonsManager(abdem)
        End Using

    End Sub

    Private Sub ContactGroupExplorer_GridDoubleClick(contactItem As ContactItem, node As Node) Handles ContactGroupExplorer.GridDoubleClick
        ' A double-click on a contact opens its properties, while a double-click on a group opens
        ' that group in the tree.
        If GetSelectedGroup() Is Nothing Then
            ABPButtonItem_Click(ABPropertiesButtonItem, Nothing)
        Else
            OpenSelectedGroup()
        End If


    End Sub


    ''' <summary>
    ''' Open group selected in explorer and show its groups and contents in the tree
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OpenSelectedGroup()
        ' GetSelectedGroup depends on which control has focus, so this does nothing unless a
        ' single group is selected in a focused grid or in the focused tree.
        If GetSelectedGroup() Is Nothing Then
            Exit Sub
        End If

        ContactTree.SelectChildGroupNode(GetSelectedGroup().Id)
    End Sub


    ''' <summary>
    ''' Returns the first item of the explorer's selection, or Nothing when there is no explorer or
    ''' nothing is selected.
    ''' </summary>
    Private Function ABGetRandomSelectedContactItem() As ContactItem
        Dim SelectedContact As ContactItem = Nothing
        Dim lItems As ContactItemList = Nothing
        If Not ContactGroupExplorer Is Nothing Then
            lItems = ContactGroupExplorer.GetSelected(True)
        End If

        If Not lItems Is Nothing Then
            If lItems.Count > 0 Then
                SelectedContact = lItems(0)
            End If
        End If

        Return SelectedContact
    End Function

    ''' <summary>
    ''' Gives priority to the item grid, then the root grid, then the tree. Each part counts as
    ''' selected when it has real focus or when the explorer's recorded focus type points to it.
    ''' Returns Nothing when no part qualifies, and an empty list when the tree node's tag is of
    ''' none of the three handled types.
    ''' </summary>
    Private Function GetSelectedObjects() As List(Of Object)
        Dim Objects As List(Of Object) = Nothing

        If Not ContactGroupExplorer Is Nothing AndAlso
            (CBool(Me.ContactGroupExplorer.ItemsGridView.Focused) Or AB_CurrentTypeOfFocus() = ExplorerSelectionInfo.TypeOfFocus.ContactGroupExplorer) Then
            Objects = ContactGroupExplorer.GetSelectedItems()

        ElseIf Not ContactGroupExplorer Is Nothing AndAlso
            (CBool(Me.ContactGroupExplorer.RootItemsGridView.Focused) Or AB_CurrentTypeOfFocus() = ExplorerSelectionInfo.TypeOfFocus.Parents) Then

            Objects = ContactGroupExplorer.GetSelectedRootItems()


        ElseIf Not ContactTree Is Nothing AndAlso
            (CBool(ContactTree.Focused) Or AB_CurrentTypeOfFocus() = ExplorerSelectionInfo.TypeOfFocus.ContactTreeLostFocus) Then

            If Not Me.ContactTree.SelectedNode Is Nothing AndAlso
                    Not Me.ContactTree.SelectedNode.Tag Is Nothing Then

                Objects = New List(Of Object)
                ' GroupNode and VirtualNode are tested before NodeBase, but each branch adds the
                ' same tag object, so the list content is the same whichever branch matches.
                If TypeOf Me.ContactTree.SelectedNode.Tag Is GroupNode Then
                    Objects.Add(CType(Me.ContactTree.SelectedNode.Tag, GroupNode))

                ElseIf TypeOf Me.ContactTree.SelectedNode.Tag Is VirtualNode Then
                    Objects.Add(CType(Me.ContactTree.SelectedNode.Tag, VirtualNode))


                ElseIf TypeOf Me.ContactTree.SelectedNode.Tag Is NodeBase Then
                    Objects.Add(CType(Me.ContactTree.SelectedNode.Tag, NodeBase))
                End If
            End If
        End If

        Return Objects
    End Function

    ''' <summary>
    ''' Unlike GetSelectedObjects, this uses only real focus. It returns Nothing unless exactly one
    ''' group is selected in the focused part; a local reference left unset in VB is Nothing.
    ''' </summary>
    Public Function GetSelectedGroup() As GroupNode

        Dim lGroup As GroupNode

        If Not ContactGroupExplorer Is Nothing AndAlso
            ContactGroupExplorer.RootItemsGridView.Focused Then

            Dim SelectedObjects = ContactGroupExplorer.GetSelectedRootItems()
            If SelectedObjects IsNot Nothing AndAlso SelectedObjects.Count = 1 AndAlso TypeOf SelectedObjects(0) Is GroupNode Then

                lGroup = SelectedObjects(0)
            End If
        ElseIf Not ContactGroupExplorer Is Nothing AndAlso
            ContactGroupExplorer.ItemsGridView.Focused Then

            Dim SelectedObjects = GetSelectedObjects()
            If SelectedObjects IsNot Nothing AndAlso SelectedObjects.Count = 1 AndAlso TypeOf SelectedObjects(0) Is UserAndGroupItem Then

                ' A grid item is a group only if ConvertToGroupNode yields a GroupNode; otherwise
                ' TryCast gives Nothing.
                lGroup = TryCast(CType(SelectedObjects(0), UserAndGroupItem).ConvertToGroupNode(), GroupNode)
            End If

            ' We take the group from ContactTree if Explorer is not focused
        ElseIf Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
            lGroup = ContactTree.GetSelectedGroupNode()

        End If

        Return lGroup

    End Function

    ''' <summary>
    ''' Looks only at the root grid and the tree, so a selection in the item grid is never returned.
    ''' The result is Nothing when neither is focused or the selection is not exactly one list.
    ''' </summary>
    Public Function GetSelectedLeterMailingList() As LetterMailingListNode

        Dim lLetterMailingList As LetterMailingListNode

        If Not ContactGroupExplorer Is Nothing AndAlso
            ContactGroupExplorer.RootItemsGridView.Focused Then

            Dim SelectedObjects = ContactGroupExplorer.GetSelectedRootItems()
            If SelectedObjects IsNot Nothing AndAlso SelectedObjects.Count = 1 AndAlso TypeOf SelectedObjects(0) Is LetterMailingListNode Then

                lLetterMailingList = SelectedObjects(0)
            End If
        ElseIf Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
            lLetterMailingList = ContactTree.GetSelectedLetterMailingListNode()

        End If

        Return lLetterMailingList

    End Function


    ''' <summary>
    ''' When the tree has focus, this is the parent of the tree's selected group. When a group is
    ''' selected in a focused grid instead, the group selected in the tree is returned, as the one
    ''' the grid's contents belong to.
    ''' </summary>
    Public Function GetSelectedGroupParent() As GroupNode
        Dim lGroupParent As GroupNode
        If Not ContactTree Is Nothing Then
            If ContactTree.Focused Then
                lGroupParent = ContactTree.GetSelectedGroupNodeParent()
            ElseIf Not GetSelectedGroup() Is Nothing Then
                lGroupParent = ContactTree.GetSelectedGroupNode()

            End If
        End If

        Return lGroupParent
    End Function

    ''' <summary>
    ''' Returns all selected users.
    ''' When global contacts are shown in explorer and Contacts node is selected
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AB_GetSelectedUsers() As UserAndGroupItem()
        ' Always returns an array, which is empty when nothing qualifies.
        Dim Users As New List(Of UserAndGroupItem)


        Dim SelectedUsersAndGroups = GetSelectedObjects()


        ' Only the first selected object is type-checked, and the loop then keeps the items whose
        ' TableId marks them as users, dropping groups.
        If SelectedUsersAndGroups IsNot Nothing AndAlso
            SelectedUsersAndGroups.Count > 0 AndAlso
               TypeOf SelectedUsersAndGroups(0) Is UserAndGroupItem Then

            For Each lUserAndGroupItem As UserAndGroupItem In SelectedUsersAndGroups
                If lUserAndGroupItem.TableId = TableIds.Users Then
                    Users.Add(lUserAndGroupItem)
                End If
            Next
        End If

        Return Users.ToArray()
    End Function

    ''' <summary>
    ''' Never returns Nothing; the list is empty when no users are selected.
    ''' </summary>
    Public Function AB_GetSelectedUsersIds() As List(Of Integer)
        Dim UserIds As New List(Of Integer)

        Dim Users = AB_GetSelectedUsers()

        For Each lUser In Users
            UserIds.Add(lUser.Id)
        Next


        Return UserIds
    End Function

    ''' <summary>
    ''' Returns None when there is no explorer, so callers can compare the result without checking
    ''' for Nothing.
    ''' </summary>
    Private Function AB_CurrentTypeOfFocus() As ExplorerSelectionInfo.TypeOfFocus
        Dim lCurrentTypeOfFocus As ExplorerSelectionInfo.TypeOfFocus

        If ContactGroupExplorer Is Nothing Then
            lCurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.None
        Else
            lCurrentTypeOfFocus = ContactGroupExplorer.CurrentTypeOfFocus
        End If

        Return lCurrentTypeOfFocus

    End Function

#End Region

#Region "Subs used by both AB and PM module"


    Public Sub RefreshContactExplorer(ByVal contactTypeId As Integer,
                                      ByVal findSearchResultNode As Boolean,
                                      ByVal lSearchArguments As SearchArguments,
                                      ByVal needReloadLetters As Boolean,
                                      ByVal needSetCurrentChar As String)

        Dim oContactTypeNode As DevComponents.AdvTree.Node

        ' Without a search result to find, the contact type node is looked up by id alone. When it
        ' is found, only the tree selection is changed and the method returns without the direct
        ' refresh below.
        If Not findSearchResultNode Then
            'Otherwise it hapens that contactTypeId = 0 and ContactTree.SelectedNode = Nothing
            'We change the icon of ContactList node when user selects library document 'Scale of services'
            'probably the node is searchResult
            oContactTypeNode = FindContactTypeNodeByContactTypeId(contactTypeId, findSearchResultNode, Nothing)
            If Not oContactTypeNode Is Nothing Then
                ContactTree.SelectedNode = oContactTypeNode
                Exit Sub
            End If

        Else
            ' For search results the node is found from the search arguments, and the explorer is
            ' refreshed directly with that node, which may be Nothing if no node matches.
            oContactTypeNode = FindContactTypeNodeByContactTypeId(contactTypeId, findSearchResultNode, lSearchArguments)
        End If


        RefreshContactExplorer(oContactTypeNode, needReloadLetters, needSetCurrentChar)

    End Sub

    Public Sub RefreshChildrenContacts()
        ' Assumes ContactGroupExplorer exists; there is no Nothing check here.
        ContactGroupExplorer.RefreshChildrenContacts()


    End Sub


    Public Sub RefreshContactExplorer(ByVal oNode As DevComponents.AdvTree.Node, ByVal needReloadLetters As Boolean, ByVal needSetCurrentChar As String)
        ' Always passes True as the fourth argument of the four-parameter overload.
        RefreshContactExplorer(oNode, needReloadLetters, needSetCurrentChar, True)
    End Sub


#End Region

End Class
End Namespace

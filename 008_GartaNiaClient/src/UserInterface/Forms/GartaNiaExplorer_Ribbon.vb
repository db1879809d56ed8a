' Adjusts the Address Book ribbon of the explorer form to match the current tree node, the
' selection and the user's permissions. It also starts group and user actions from that ribbon.
' The Check* routines enable or disable buttons, and ShowRibbonPanels decides which buttons are
' visible for the current tree type. Changes that alter a label or the set of visible buttons set
' NeedRecalcRibbonPanel or call RecalcRibbonPanel so the panel layout is redone. The create, edit
' and delete routines all fill a GroupAction with the tree, the explorer and the control that
' opened it, then pass it to Action.Execute.
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.ActionModel.PublicModule
Imports GartaNia.Client.AddressBookHelper
Imports GartaNia.Client.BaseClasses
Imports GartaNia.Client.Common
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.Errors
Imports GartaNia.Client.Forms
Imports GartaNia.Client.Ribbon
Imports GartaNia.Client.UI
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Extensions
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Functions
Imports System.ComponentModel

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase

#Region "Address Book"

#Region "Ribbon Check"
        ''' <summary>
        ''' Sets the user-related buttons from the selected users. The delete-group button is also
        ''' enabled here when a local, non-external group is selected and the delete-from-database
        ''' permission is held.
        ''' </summary>
        Private Sub CheckUserRibbon()
            Dim selectedUsers As UserAndGroupItem() = AB_GetSelectedUsers()
            ' With nothing selected the routine returns at once, so every button keeps the state
            ' it had before.
            If selectedUsers.Length = 0 Then Return
            ' Properties and vCard only make sense for exactly one user, so two or more selected
            ' users disable both.
            Dim allow As Boolean = selectedUsers.Length = 1
            SetPropertiesButtonEnabled(ABPropertiesButtonItem, allow)
            ABUserOpenVCardButtonItem.Enabled = selectedUsers.Length = 1
            Dim oldtext As String = ABHideUserButtonItem.Text
            ' Hide/unhide is offered only when every selected user is disabled and all share the
            ' same hidden state. Example: two disabled users, one hidden and one not, fail the
            ' second test, so the button is disabled and shows the default "hide user" label.
            If selectedUsers.All(Function(u) CType(u, ContactGroupExplorerItem).Disabled) AndAlso (selectedUsers.All(Function(u) u.Hidden) OrElse selectedUsers.All(Function(u) Not u.Hidden)) Then
                ABHideUserButtonItem.Enabled = True
                ' The first user's Hidden flag stands for all of them, because the check above
                ' guarantees they match. The label is plural or singular by selection count.
                ABHideUserButtonItem.Text = If(selectedUsers(0).Hidden,
                                                   If(selectedUsers.Length > 1, GetLabel("@General_UnhideUsers"), GetLabel("@Contact_UnhideUser")),
                                                   If(selectedUsers.Length > 1, GetLabel("@General_HideUsers"), GetLabel("@General_HideUser")))
            Else
                ABHideUserButtonItem.Enabled = False
                ABHideUserButtonItem.Text = GetLabel("@General_HideUser")
            End If
            ABHideUserButtonItem.Tooltip = ABHideUserButtonItem.Text
            ' A changed label changes the button's size, so the panel is flagged for a layout
            ' recalculation only when the text differs.
            If oldtext <> ABHideUserButtonItem.Text Then NeedRecalcRibbonPanel = True
            ABDeleteUserButtonItem.Enabled = Check_ABDeleteUserButtonItem_Enable(selectedUsers)
            Dim selectedGroup As GroupNode = ContactTree.GetSelectedGroupNode()
            ' This block can only switch the delete button on, never off. If any condition fails,
            ' the button keeps whatever state it already had.
            If selectedGroup IsNot Nothing Then
                Dim hasDeletePermission As Boolean = False
                ' With no permission table loaded, the delete permission counts as missing.
                If GeneralPermission IsNot Nothing Then
                    hasDeletePermission = CType(GeneralPermission, PermissionHashTable).HasPermission(Fundamentals.Enums.Function.ABDeleteGroupFromDB)
                End If
                If hasDeletePermission Then
                    If selectedGroup.IsLocalGroup AndAlso Not selectedGroup.IsExternalGroup Then
                        ABDeleteButtonItem.Enabled = True
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Decides whether the single selected user may be deleted. It needs the change-password
        ''' management permission. The user with Id 1 is always refused. A web user qualifies only
        ''' while disabled, and a local user only when not external. Any other type is refused.
        ''' </summary>
        Private Function Check_ABDeleteUserButtonItem_Enable(ByVal users As UserAndGroupItem()) As Boolean
            Try
                Dim user As UserAndGroupItem
                ' Zero users, several users or a Nothing array all return False, so deleting is
                ' one user at a time.
                If users Is Nothing OrElse users.Count <> 1 Then Return False
                If GeneralPermission Is Nothing OrElse Not CType(GeneralPermission, PermissionHashTable).HasPermission(Fundamentals.Enums.Function.ManageableRightsChangePassword) Then Return False
                user = users(0)
                If user Is Nothing Then Return False
                If user.Id = 1 Then
                    Return False
                ElseIf (CType(user, ContactGroupExplorerItem).UserType = UserType.Web) AndAlso (CType(user, ContactGroupExplorerItem).Disabled) Then
                    Return True
                ElseIf (CType(user, ContactGroupExplorerItem).UserType = UserType.Local AndAlso (Not user.IsExternaUser)) Then
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                ' Errors are shown to the user rather than thrown, and the function then returns
                ' False below, so a failure leaves the button disabled.
                Call New ExceptionMessage(ex).ShowDialog()
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Enables the saved-search buttons. Focus inside the search results enables all three and
        ''' ends there. Otherwise the search root allows only refresh, and a single search item
        ''' allows delete, refresh and run. Any other node type leaves the three buttons as they
        ''' were.
        ''' </summary>
        Private Sub CheckABSearchRibbon(ByVal selectedNodeType As ContactTypeTreeView.CurrentTypeNode, ByVal focusedCOntrol As ExplorerSelectionInfo.TypeOfFocus)
            ABSearchRibbonBar.Visible = True
            ABSearchRibbonBar.Enabled = True
            If focusedCOntrol = ExplorerSelectionInfo.TypeOfFocus.SearchExplorer Then
                ABDeleteSearchButtonItem.Enabled = True
                ABRefreshSearchButtonItem.Enabled = True
                ABRunSearchButtonItem.Enabled = True
                Exit Sub
            End If
            If selectedNodeType = ContactTypeTreeView.CurrentTypeNode.SearchRoot Then
                ABDeleteSearchButtonItem.Enabled = False
                ABRefreshSearchButtonItem.Enabled = True
                ABRunSearchButtonItem.Enabled = False
            End If
            If selectedNodeType = ContactTypeTreeView.CurrentTypeNode.SearchItem Then
                ABDeleteSearchButtonItem.Enabled = True
                ABRefreshSearchButtonItem.Enabled = True
                ABRunSearchButtonItem.Enabled = True
            End If
        End Sub
#End Region

#Region "Ribbon Show"

        Private Sub ShowRibbonPanels(ByVal currentTreeType As TreeItemtype, ByVal currentTypeNode As ContactTypeTreeView.CurrentTypeNode)
            ' Reads the Filterable_Lists setting and compares its Standard value with
            ' AddressbookAdvanced. The permissions button is visible only in that mode.
            Dim AddressBookAdvanceEnabled As Boolean = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.Filterable_Lists).Value, Setting.DropDownValueNew).Value(Setting.TypeSetting.Standard) = Setting.Lists.AddressbookAdvanced
            ABAddressBookPermissionsButtonItem.Visible = AddressBookAdvanceEnabled
            ' These two visibility lines run before the early exits below, so they are refreshed
            ' on every call.
            OpenVCardButtonItem.Visible = currentTreeType = TreeItemtype.Contact AndAlso GartaNia.Fundamentals.Model.Email.Email.AdvancedOutlookFeaturesEnabled
            ' One visible button that belongs only to a tree type marks the ribbon as already laid
            ' out for that type. The rest of the routine is then skipped to avoid another panel
            ' recalculation.
            If ABCreatePersonButtonItem.Visible AndAlso currentTreeType = TreeItemtype.Contact Then Exit Sub 'nothing to do
            If ABCreateGroupButtonItem.Visible AndAlso (currentTreeType = TreeItemtype.User) Then Exit Sub 'nothing to do
            ' For letter-mailing trees the layout also counts as current only when the filter
            ' bar's visibility already matches whether the node is the LetterMailingLists root.
            ' Moving between the root and a list therefore still rebuilds the ribbon.
            If AB_NewLetterMailingListButtonItem.Visible AndAlso (currentTreeType = TreeItemtype.LetterMailing AndAlso ABFilterRibbonBar.Visible = (currentTypeNode = ContactTypeTreeView.CurrentTypeNode.LetterMailingLists)) Then Exit Sub 'nothing to do
            ABCreatePersonButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABCreateCompanyButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ' Creating a company from CVR also needs the licensed CVR module, so without it the
            ' button stays hidden even in the contact tree.
            Dim cvrLicense As Boolean = MyApplication.License.HasModule(GartaNia.Fundamentals.Model.License.LicenseType.CVR)
            ABCreateCompanyFromCVRButtonItem.Visible = cvrLicense AndAlso currentTreeType = TreeItemtype.Contact
            ABCreatePersonToCompanyButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABCreateGroupButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABCreateWebUserButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABDeleteUserButtonItem.Visible = currentTreeType = TreeItemtype.User
            AB_NewLetterMailingListButtonItem.Visible = currentTreeType = TreeItemtype.LetterMailing
            ABMoveButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            CompanyMergeButtonItem.Visible = currentTreeType = TreeItemtype.Contact

            ABAddUserToGroupButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABAttachGroupButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABDetachGroupButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABHideUserButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABUserOpenVCardButtonItem.Visible = currentTreeType = TreeItemtype.User
            ABSetPropertiesForMLContactsButtonItem.Visible = currentTreeType = TreeItemtype.LetterMailing
            ' The responsible-management button needs the same change-password permission used for
            ' deleting users. This line casts GeneralPermission without a Nothing check.
            ABUserManageResponsibleRibbonButton.Visible = currentTreeType = TreeItemtype.User AndAlso CType(GeneralPermission, PermissionHashTable).HasPermission(Fundamentals.Enums.Function.ManageableRightsChangePassword)
            ABCreateAttachCompanyButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABCreateDetachButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            AttachPersonButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABActionAttachDetachItemContainer.Visible = currentTreeType = TreeItemtype.Contact
            ABPrimaryPersonButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABShowRelatedProjectsButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABShowRelatedDocumentsButtonItem.Visible = currentTreeType = TreeItemtype.Contact
            ABPrimaryPrsnRelateProjContainer.Visible = currentTreeType = TreeItemtype.Contact
            ABSqlViewRibbonBar.Visible = currentTreeType = TreeItemtype.Contact
            ABFilterRibbonBar.Visible = currentTypeNode = ContactTypeTreeView.CurrentTypeNode.LetterMailingLists
            ABSendRibbonBar.Visible = True ' Fast hack
            ' Reached only after visibility actually changed, so the panel layout is always
            ' recalculated from here.
            NeedRecalcRibbonPanel = True
        End Sub
#End Region

#Region "Delete"
        ''' <summary>
        ''' Returns true if the user may delete the selected contacts and none of them is in use.
        ''' </summary>
        ''' <returns>True if contact can be deleted</returns>
        Public Function IsUserAllowedDeleteSelectedContacts(ByVal selectedContactItemList As ContactItemList) As Boolean

            ' Two permission models apply. With contact permissions allowed, the user must have
            ' created every selected contact or hold ABManageAllContacts. Otherwise the general
            ' AB_DeleteContacts right decides. In both cases the list's own AllowDelete must also
            ' be true.
            If GartaNia.Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed() Then
                IsUserAllowedDeleteSelectedContacts = selectedContactItemList.AllowDelete AndAlso (selectedContactItemList.AreAllCreatedByCurrentUser OrElse HasABPermission(Fundamentals.Enums.Function.ABManageAllContacts))
            Else
                Dim permissionTable As PermissionHashTable
                permissionTable = CType(CommonFunctions.GeneralPermission, PermissionHashTable)
                IsUserAllowedDeleteSelectedContacts = selectedContactItemList.AllowDelete AndAlso permissionTable.HasPermission(Fundamentals.Enums.Function.AB_DeleteContacts)
            End If

            ' Permission alone is not enough: if any selected contact is reported in use by the
            ' dependency cache, the answer becomes False. For an empty list the loop does nothing
            ' and the permission result stands.
            If IsUserAllowedDeleteSelectedContacts Then

                For Each contactItem As ContactItem In selectedContactItemList
                    If DependencyCache.InUse(My.MyApplication.Provider, NodeType.Contact, ContactDependenceList, contactItem.ContactId, "") Then
                        Return False
                    End If
                Next
            End If
        End Function
#End Region

#Region "Merge"
        ''' <summary>
        ''' Only real contacts can be merged, so other node types and shortcuts are rejected first.
        ''' After that, the same two permission models as for deleting decide the result, testing
        ''' the creator against the current provider user.
        ''' </summary>
        Public Function IsUserAllowedMergeSelectedContact(ByVal selectedContact As ContactItem) As Boolean
            If selectedContact.Type <> NodeType.Contact OrElse CType(selectedContact, ContactItem).IsShortcut Then
                Return False
            End If
            If GartaNia.Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed Then
                Dim provider = My.MyApplication.Provider
                Return selectedContact.CreatedBy = provider.UserId OrElse HasABPermission(Fundamentals.Enums.Function.ABManageAllContacts)
            Else
                Dim permissionTable As PermissionHashTable
                permissionTable = CType(CommonFunctions.GeneralPermission, PermissionHashTable)
                Return permissionTable.HasPermission(Fundamentals.Enums.Function.ABMergeContact)
            End If

        End Function
#End Region
#Region "NewMailingLetterList"

        ''' <summary>
        ''' The "new list" action is available whenever the letter-mailing root is selected; no
        ''' permission is checked here.
        ''' </summary>
        Private Sub CheckLetterMailingListRootRibbon()
            AB_NewLetterMailingListButtonItem.Enabled = True
        End Sub

        ''' <summary>
        ''' Sets the ribbon for one selected mailing list. Private lists always allow properties and
        ''' deletion. Shared lists need the matching list permission for each.
        ''' </summary>
        Private Sub CheckLetterMailingListRibbon()
            Dim letterMailingList As LetterMailingListNode = GetSelectedLeterMailingList()
            If letterMailingList Is Nothing Then Exit Sub
            ' A list, not the root, is selected, so creating a new list from here is disabled.
            AB_NewLetterMailingListButtonItem.Enabled = False
            Dim permission As Boolean = True
            If letterMailingList.IsShared Then permission = CType(GeneralPermission, PermissionHashTable).HasPermission(Fundamentals.Enums.Function.NewLetterMailingList)
            ' Without permission, properties and bulk property editing are left in their current
            ' state rather than disabled.
            If permission Then
                SetPropertiesButtonEnabled(ABPropertiesButtonItem, True)
                ABSetPropertiesForMLContactsButtonItem.Enabled = True
            End If
            Dim iPermission As Boolean = True
            If letterMailingList.IsShared Then iPermission = CType(GeneralPermission, PermissionHashTable).HasPermission(Fundamentals.Enums.Function.DeleteLetterMailingList)

            ' The dependency lookup returns a use status. It is compared with the two blocking
            ' values on the next line.
            Dim status = DependencyCache.InUse(My.MyApplication.Provider, LetterMailingListDependenceList, NodeType.LetterMailingList, letterMailingList.Id)

            ' Delete stays enabled unless the list is in use in a way that blocks deleting it.
            ABDeleteButtonItem.Enabled = iPermission AndAlso status <> UseStatus.UsedCanNotBeDeleted AndAlso status <> UseStatus.InUse
            ' Sending is enabled for any selected list, whatever the permission outcome.
            ABSendButtonItem.Enabled = True

        End Sub
#End Region

#Region "DeleteMailingListEntry"

        ''' <summary>
        ''' Sets the ribbon when entries inside a mailing list are selected. It needs at least one
        ''' entry and a selected list in the tree. Properties apply to a single entry only.
        ''' </summary>
        Private Sub CheckLetterMailingListEntryRibbon()
            Dim selectedLetterMailingListEntries As List(Of LetterMailinigListEntryItem) = ContactGroupExplorer.GetSelectedMailingListEntries()
            If selectedLetterMailingListEntries Is Nothing OrElse selectedLetterMailingListEntries.Count = 0 Then Exit Sub
            Dim letterMailingList As LetterMailingListNode
            ' letterMailingList stays Nothing when ContactTree is Nothing, and the check below
            ' then ends the routine.
            If ContactTree IsNot Nothing Then letterMailingList = ContactTree.GetSelectedLetterMailingListNode()

            If letterMailingList Is Nothing Then Exit Sub
            AB_NewLetterMailingListButtonItem.Enabled = False
            Dim allow As Boolean = selectedLetterMailingListEntries.Count = 1
            SetPropertiesButtonEnabled(ABPropertiesButtonItem, allow)
            ' Removing entries from a shared list depends on the NewLetterMailingList permission.
            ' Entries of a private list can always be removed.
            If letterMailingList.IsShared Then
                ABDeleteButtonItem.Enabled = CType(GeneralPermission, PermissionHashTable).HasPermission(Fundamentals.Enums.Function.NewLetterMailingList)
            Else
                ABDeleteButtonItem.Enabled = True
            End If
            ABSendButtonItem.Enabled = True
        End Sub
#End Region

#Region "UnifyDeleteButtonLabelForObjectsAndGroupMembers"

        ''' <summary>
        ''' Show "Delete" or "Remove user from group".
        ''' Depends whether parent group is selected or Users in theirs folders.
        ''' </summary>
        Private Sub FixDeleteButtonLabel(ByVal contactExplorerSelectionList As List(Of Object))
            ' The label is chosen by later rules overriding earlier ones. Example: group members
            ' are selected while the LetterMailingLists node is current and the tree lacks focus,
            ' so the "remove from list" label wins over "remove user from group".
            Dim newLabel As String = GetLabel("@General_Delete")

            ' Only the first selected item is inspected. A group-member row there means the delete
            ' action removes membership instead of deleting the user.
            If contactExplorerSelectionList IsNot Nothing AndAlso contactExplorerSelectionList.Count > 0 AndAlso (TypeOf contactExplorerSelectionList(0) Is UserAndGroupItem AndAlso CType(contactExplorerSelectionList(0), UserAndGroupItem).TableId = NodeType.GroupMember) Then newLabel = GetLabel("@Contact_RemoveUserFromGroup")
            Dim selectedContactTypeNode As ContactTypeTreeView.CurrentTypeNode = ContactTree.SelectedTypeNode
            If selectedContactTypeNode = ContactTypeTreeView.CurrentTypeNode.LetterMailingLists AndAlso Not ContactTree.Focused Then newLabel = GetLabel("@AlertNotifcationGridControl_RemoveFromList")
            ' The panel is recalculated only when the text really changes, because that is the
            ' only time the button size can change.
            If ABDeleteButtonItem.Text <> newLabel Then
                ABDeleteButtonItem.Text = newLabel
                RecalcRibbonPanel(AddressRibbonPanel, Nothing, True, False, True)
            End If
        End Sub
#End Region

#Region "Properties"
        ''' <summary>
        ''' Opens the edit dialog for a group. A single GroupNode selected in the explorer takes
        ''' precedence; otherwise the group selected in the tree is used. With neither, nothing
        ''' happens.
        ''' </summary>
        Private Sub ShowGroupProperties()
            Dim selectedObjects As List(Of Object) = GetSelectedObjects()
            Dim selectedGroup As GroupNode
            If selectedObjects Is Nothing OrElse selectedObjects.Count <> 1 OrElse Not TypeOf (selectedObjects(0)) Is GroupNode Then

                selectedGroup = GetSelectedGroup()

                If selectedGroup Is Nothing Then Return
            Else
                selectedGroup = CType(selectedObjects(0), GroupNode)
            End If

            Dim groupAction As ActionBase
            groupAction = New GroupAction
            groupAction.Tree = ContactTree
            groupAction.Explorer = ContactGroupExplorer
            ' The opener type records which control started the action: the tree when it has
            ' focus, otherwise the explorer. The same pattern repeats in the routines below.
            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                groupAction.OpenerType = Action.OpenerType.ContactTree
            Else
                groupAction.OpenerType = Action.OpenerType.ContactGroupExplorer
            End If

            groupAction.Id = selectedGroup.Id
            groupAction.Name = selectedGroup.Name
            groupAction.ParentId = selectedGroup.Parent
            groupAction.ParentType = selectedGroup.ParentNodeType
            ' The action is sent as a Varsets node with the VarSetEdit job, not with the group's
            ' own node type.
            groupAction.Type = NodeType.Varsets
            groupAction.Job = Job.VarSetEdit
            Call New Action(groupAction).Execute()
        End Sub
#End Region

#Region "CreateGroup"
        ''' <summary>
        ''' Starts group creation only when the tree's selected node is a group or a virtual node.
        ''' The selected node's id, name, parent and type go into the action unchanged.
        ''' </summary>
        Private Sub CreateGroup()
            Dim selectedNode As NodeBase = ContactTree.GetSelectedNode()
            If selectedNode Is Nothing Then Exit Sub
            If TypeOf selectedNode Is GroupNode OrElse TypeOf selectedNode Is VirtualNode Then
                Dim groupAction As ActionBase
                groupAction = New GroupAction
                groupAction.Tree = ContactTree
                groupAction.Explorer = ContactGroupExplorer
                If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                    groupAction.OpenerType = Action.OpenerType.ContactTree
                Else
                    groupAction.OpenerType = Action.OpenerType.ContactGroupExplorer
                End If
                groupAction.Id = selectedNode.Id
                groupAction.Name = selectedNode.Name
                groupAction.ParentId = selectedNode.Parent
                groupAction.ParentType = selectedNode.ParentNodeType
                groupAction.Type = selectedNode.NodeType
                groupAction.Job = Job.GROUP_CREATE
                Call New Action(groupAction).Execute()
            End If
        End Sub
#End Region

#Region "CreateWebUser"
        ''' <summary>
        ''' Starts web sign-up for a group. It leaves early unless the tree has a selected group or
        ''' the explorer selection is exactly one GroupNode.
        ''' </summary>
        Private Sub CreateWebUser()
            Dim selectedObjects As List(Of Object) = GetSelectedObjects()
            If GetSelectedGroup() Is Nothing AndAlso (selectedObjects Is Nothing OrElse selectedObjects.Count <> 1 OrElse Not (TypeOf (selectedObjects(0)) Is GroupNode)) Then Exit Sub
            Dim selectedGroup As GroupNode

            ' This test checks only that the first selected object is a GroupNode, not the count.
            ' If it is, that object wins over the tree's selected group.
            If selectedObjects IsNot Nothing AndAlso selectedObjects.Count > 0 AndAlso TypeOf selectedObjects(0) Is GroupNode Then
                selectedGroup = CType(selectedObjects(0), GroupNode)
            Else
                selectedGroup = GetSelectedGroup()
            End If

            Dim groupAction As ActionBase
            groupAction = New GroupAction
            groupAction.Tree = ContactTree
            groupAction.Explorer = ContactGroupExplorer
            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                groupAction.OpenerType = Action.OpenerType.ContactTree
            Else
                groupAction.OpenerType = Action.OpenerType.ContactGroupExplorer
            End If

            groupAction.Id = selectedGroup.Id
            groupAction.Name = selectedGroup.Name
            groupAction.ParentId = selectedGroup.Parent
            groupAction.ParentType = selectedGroup.ParentNodeType
            groupAction.Type = selectedGroup.NodeType
            groupAction.Job = Job.WebSignUp
            Call New Action(groupAction).Execute()

        End Sub
#End Region

#Region "DeleteUser"
        ''' <summary>
        ''' Starts deletion of the selected users as one action. Nothing happens when no user ids
        ''' are selected.
        ''' </summary>
        Private Sub DeleteUsers()
            If AB_GetSelectedUsersIds.Count = 0 Then Exit Sub
            Dim selectedGroup As GroupNode = ContactTree.GetSelectedGroupNode()
            Dim groupAction As ActionBase
            groupAction = New GroupAction
            groupAction.Tree = ContactTree
            groupAction.Explorer = ContactGroupExplorer
            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                groupAction.OpenerType = Action.OpenerType.ContactTree
            Else
                groupAction.OpenerType = Action.OpenerType.ContactGroupExplorer
            End If
            ' Id stays 0 because the action targets the selected users, not a single node.
            groupAction.Id = 0 'N/A
            ' The selected group's own Id is passed as ParentId. Without a selected group, the
            ' name and parent fields keep their defaults.
            If selectedGroup IsNot Nothing Then
                groupAction.Name = selectedGroup.Name
                groupAction.ParentId = selectedGroup.Id
                groupAction.ParentType = selectedGroup.ParentNodeType
            End If
            groupAction.Type = NodeType.Varsets
            groupAction.Job = Job.WebSignUpDelete
            Call New Action(groupAction).Execute()

        End Sub
#End Region

#End Region

    End Class
End Namespace

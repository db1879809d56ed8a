' Routes the address-book ribbon buttons of the explorer form to the right operation for whatever
' is selected in the contact type tree and the contact grid. Most handlers read
' ContactTree.SelectedTypeNode, the tree's focus, and the selection from
' ContactGroupExplorer.GetSelected or AB_GetSelectedUsers. They then either call a helper of this
' form for groups, users, mailing lists and search criteria, or fill a ContactAction or
' GroupAction and run it through ActionModel.Action.Execute. The shared ABPButtonItem_Click serves
' seven buttons, and ABRefreshButtonItem_Click reloads the tree and grid according to the node
' type. Whether the tree or the grid has focus often decides between acting on a folder and acting
' on the items inside it.
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Forms.GartaNia.Client.UserInterface.Utilities
Imports GartaNia.Client.UserInterface.Properties
Imports GartaNia.Fundamentals.Commands
Imports GartaNia.Client.UI
Imports GartaNia.Client.UserInterface.Schedule
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.GartaNiaResponse
Imports GartaNia.Client.UserInterface.Objects
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.AdvTree
Imports GartaNia.Fundamentals.Model.Appointments
Imports GartaNia.Fundamentals.DataAccess
Imports GartaNia.Client.UserInterface.Project
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.FileExplorer
Imports GartaNia.Fundamentals.Model.LetterMailing
Imports GartaNia.Client.UserInterface.FileSystem
Imports GartaNia.Client.UserInterface.Reports
Imports GartaNia.Client.UserInterface.Forms.Dialogs
Imports GartaNia.Client.UserInterface.Objects.Preview
Imports GartaNia.Fundamentals.Crypto
Imports GartaNia.Client.UserInterface.Objects.NetOutlook
Imports GartaNia.Client.UserInterface.BaseInterface.Interfaces
Imports GartaNia.Application.SpamFilter
Imports GartaNia.Fundamentals.Enums.NetOutlook
Imports GartaNia.Client.UserInterface.Forms.Dialogs.Email
Imports GartaNia.Client.UserInterface.BaseClasses.Extensions
Imports GartaNia.Fundamentals.Enums.Sorting
Imports GartaNia.Fundamentals.Helper
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Sorting
Imports GartaNia.Client.UserInterface.Project.Areas
Imports GartaNia.Client.UserInterface.Forms.eSignature
Imports GartaNia.Fundamentals.eSignature
Imports GartaNia.Client.UserInterface.Objects.eSignature
Imports GartaNia.Client.UserInterface.Forms.Dialogs.FileSystem
Imports GartaNia.Client.UserInterface.Forms.Bookmark
Imports GartaNia.Fundamentals.Enums.Project
Imports GartaNia.Client.UserInterface.Contact.Project
Imports GartaNia.Fundamentals.Enums.FileSystem
Imports DevComponents.DotNetBar.SuperGrid

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable


#Region "Fields"

#End Region

#Region "AddressBook EventHandlers and Helper methods"

        ''' <summary>
        ''' Shared handler for seven ribbon buttons. The Job comes from three inputs: the button
        ''' that raised the event, the node type selected in ContactTree, and, for contact folders,
        ''' the TableId of the first selected grid contact. Group, user, mailing-list and
        ''' search-criteria nodes go to helper methods of this form. Everything else builds a
        ''' ContactAction and executes it. It can also be called directly with a Nothing or
        ''' non-ButtonItem sender, and with ContactLocateEventArgs as e.
        ''' </summary>
        Private Sub ABPButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABPropertiesButtonItem.Click, ABDeleteButtonItem.Click, ABCreatePersonToCompanyButtonItem.Click, ABCreateAttachCompanyButtonItem.Click, ABCreateDetachButtonItem.Click, ABEnableDisableContactButtonItem.Click, ABDeleteSearchButtonItem.Click
            '5.4.3.2-21 Alter both methods to allow delete from address book for search and search results 30/04/2010
            '5.4.3.2-22 Add field to reprint as attachment used when document is reprint. Change class to make this work 30/04/2010
            '5.4.3.2-24 Allow create person to company using ribbon bar. 07/05/2010
            '5.4.4.1-03 Fix issue as cannot add Person to company if that person has not logged on. 01/07/2010
            '5.4.4.2-10 Implement full move at contact level 30/09/2010
            '5.4.4.7-04 Implement ability to handle contact from quick launch 07/10/2011
            '5.5.4-46 Add ability to create and edit users and groups in GartaNia 08/02/2012
            If sender Is Nothing OrElse TypeOf sender IsNot ButtonItem OrElse DirectCast(sender, ButtonItem).Enabled Then
                If ContactGroupExplorer IsNot Nothing Then
                    ' The explorer's context menu is closed before any branch runs, for every node
                    ' type.
                    ContactGroupExplorer.HideContextMenu()
                End If
                ' Matches the properties button itself or any ButtonItem whose Name equals its
                ' Name ignoring case, so a second item carrying the same name also counts as a
                ' properties click.
                Dim ShowProperties As Boolean = sender Is ABPropertiesButtonItem OrElse (TypeOf (sender) Is ButtonItem AndAlso DirectCast(sender, ButtonItem).Name.ToLower.Equals(CType(ABPropertiesButtonItem, BaseItem).Name.ToLower))
                ' Both the normal and the search delete button count as delete; the remaining
                ' buttons are only told apart in the Case Else branch.
                Dim DeleteIsClicked As Boolean = sender Is ABDeleteButtonItem Or sender Is ABDeleteSearchButtonItem
                If ContactTree IsNot Nothing Then
                    ' Everything below branches on this value; node types not named in any Case
                    ' fall through to the contact-action path in Case Else.
                    Dim SelectedNodeType As ContactTypeTreeView.CurrentTypeNode = ContactTree.SelectedTypeNode
                    Select Case SelectedNodeType
                        ' On group folders, properties and delete act on the group itself, and the
                        ' other buttons do nothing.
                        Case ContactTypeTreeView.CurrentTypeNode.AdministratorsGroup, ContactTypeTreeView.CurrentTypeNode.UserGroup, ContactTypeTreeView.CurrentTypeNode.WebUserGroup, ContactTypeTreeView.CurrentTypeNode.WebUsersNoGroup
                            If ShowProperties Then
                                ShowGroupProperties()
                            ElseIf DeleteIsClicked Then
                                DeleteGroup()
                            End If
                        Case ContactTypeTreeView.CurrentTypeNode.UserFoundBySearchResult, ContactTypeTreeView.CurrentTypeNode.Users
                            ' With the tree focused, the click targets the selected group rather
                            ' than the users listed in the grid.
                            If ShowProperties AndAlso ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                                ShowGroupProperties()
                            ElseIf DeleteIsClicked Then
                                ' Delete removes the group when the tree has focus or a group is
                                ' selected; only otherwise are the grid's users removed from their
                                ' group.
                                If ContactTree IsNot Nothing AndAlso (ContactTree.Focused Or GetSelectedGroup() IsNot Nothing) Then
                                    DeleteGroup()
                                Else
                                    RemoveUserFromGroup()
                                End If
                            ElseIf ShowProperties Then
                                ' Grid-focused properties prefer the selected users and fall back
                                ' to the selected group; with neither selected nothing happens.
                                If AB_GetSelectedUsers.Length > 0 Then
                                    ShowUserProperties()
                                ElseIf GetSelectedGroup() IsNot Nothing Then
                                    ShowGroupProperties()
                                End If
                            End If
                        ' For Administrators only the properties button has an effect, and it
                        ' opens user properties.
                        Case ContactTypeTreeView.CurrentTypeNode.Administrators
                            If ShowProperties Then
                                ShowUserProperties()
                            End If
                        ' These contact list folders only handle properties here; delete and the
                        ' other buttons on these nodes never reach the contact-action path.
                        Case ContactTypeTreeView.CurrentTypeNode.Company, ContactTypeTreeView.CurrentTypeNode.ContactGroup, ContactTypeTreeView.CurrentTypeNode.CreditNotes, ContactTypeTreeView.CurrentTypeNode.Invoices, ContactTypeTreeView.CurrentTypeNode.Orders, ContactTypeTreeView.CurrentTypeNode.Persons, ContactTypeTreeView.CurrentTypeNode.ShipViaCode, ContactTypeTreeView.CurrentTypeNode.Suppliers
                            If ShowProperties Then
                                ShowUserProperties()
                            End If
                        ' On the folder holding all mailing lists, properties edits the selected
                        ' list and delete removes it.
                        Case ContactTypeTreeView.CurrentTypeNode.LetterMailingLists
                            If ShowProperties Then
                                EditLetterMailingList()
                            ElseIf DeleteIsClicked Then
                                DeleteLetterMailingList()
                            End If
                        Case ContactTypeTreeView.CurrentTypeNode.LetterMailingList
                            ' Inside one mailing list, tree focus makes the list itself the
                            ' target, and grid focus makes the selected entry the target.
                            If ShowProperties AndAlso ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                                EditLetterMailingList()
                            ElseIf DeleteIsClicked Then
                                If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                                    DeleteLetterMailingList()
                                Else
                                    DeleteLetterMailingListEntry()
                                End If
                            ElseIf ShowProperties Then
                                EditLetterMailingListEntry()
                            End If
                        ' Both search nodes delete through DeleteSearchCriteria. SearchResults
                        ' requires ContactTree and SearchCriteria requires ContactGroupExplorer,
                        ' and no other button has an effect on them.
                        Case ContactTypeTreeView.CurrentTypeNode.SearchResults
                            If DeleteIsClicked Then
                                If ContactTree IsNot Nothing Then
                                    DeleteSearchCriteria()
                                End If
                            End If
                        Case ContactTypeTreeView.CurrentTypeNode.SearchCriteria
                            If DeleteIsClicked Then
                                If ContactGroupExplorer IsNot Nothing Then
                                    DeleteSearchCriteria()
                                End If
                            End If
                        Case Else
                            Dim CreateAttachCompanyIsClicked As Boolean = sender Is ABCreateAttachCompanyButtonItem
                            Dim CreateDetachIsClicked As Boolean = sender Is ABCreateDetachButtonItem
                            Dim CreatePersonToCompanyIsClicked As Boolean = sender Is ABCreatePersonToCompanyButtonItem
                            Dim EnableDisableIsClicked As Boolean = sender Is ABEnableDisableContactButtonItem
                            Dim Contacts As ContactItemList = Nothing
                            If ContactGroupExplorer IsNot Nothing Then
                                ' GetSelected(True) returns the grid's selected contacts; without
                                ' an explorer Contacts stays Nothing, which later counts as an
                                ' empty selection.
                                Contacts = ContactGroupExplorer.GetSelected(True)
                            End If
                            ' These locals start at their type defaults and are only set on some
                            ' paths; ContactItem stays Nothing on the AttachCompanyToContact path,
                            ' which is why later steps test JobType before reading it.
                            Dim JobType As Job
                            Dim ContactItem As ContactItem
                            Dim ParentId As Integer
                            Dim NodeType As GartaNia.Fundamentals.Enums.NodeType
                            ' Attach-company on the users-and-groups folders picks its direction
                            ' by focus. With tree focus or an empty grid selection, the selected
                            ' tree node supplies the company (AttachCompanyToContact). Otherwise
                            ' the first selected grid contact becomes the company that contacts
                            ' are attached to.
                            If (SelectedNodeType = ContactTypeTreeView.CurrentTypeNode.AllUserAndUserGroups Or SelectedNodeType = ContactTypeTreeView.CurrentTypeNode.UsersAndGroupsFoundBySearchStep1) AndAlso CreateAttachCompanyIsClicked Then
                                '5.4.4.5-29 Fix issue with focus after attaching groups and users. 24/06/2011
                                If ContactTree.Focused OrElse Contacts Is Nothing OrElse Contacts.Count = 0 Then
                                    JobType = Job.AttachCompanyToContact
                                Else
                                    JobType = Job.AttachContactsToCompany
                                End If
                            Else
                                ' Every other path needs a grid selection, and properties or
                                ' create-person-to-company need exactly one contact; for example,
                                ' three selected contacts make a properties click return without
                                ' doing anything.
                                If Contacts Is Nothing OrElse Contacts.Count = 0 Then
                                    Exit Sub
                                End If
                                If (ShowProperties OrElse CreatePersonToCompanyIsClicked) AndAlso Contacts.Count <> 1 Then
                                    Exit Sub
                                End If
                                ' Only the first selected contact drives the action; the rest of
                                ' the selection is used only by the count test in the detach
                                ' branch.
                                ContactItem = Contacts(0)
                                ' ParentId comes from the tree node: a NodeBase gives its Id,
                                ' SearchArguments give their ContactTypeId, and any other tag type
                                ' leaves ParentId at 0. A missing node or tag throws instead of
                                ' running an action without a parent.
                                If ContactTree.SelectedNode IsNot Nothing AndAlso ContactTree.SelectedNode.Tag IsNot Nothing Then
                                    If TypeOf (ContactTree.SelectedNode.Tag) Is NodeBase Then
                                        ParentId = CType(ContactTree.SelectedNode.Tag, NodeBase).Id
                                    ElseIf TypeOf ContactTree.SelectedNode.Tag Is SearchArguments Then
                                        ParentId = CType(ContactTree.SelectedNode.Tag, SearchArguments).ContactTypeId
                                    End If
                                Else
                                    Throw New Exception("ABPButtonItem_Click. Unknown tag in ContactTree.SelectedNode")
                                End If
                            End If
                            ' The action carries the tree and explorer references, and OpenerType
                            ' marks it as started from a menu item.
                            Dim Action As New ActionModel.ContactAction
                            Action.Tree = ContactTree
                            Action.Explorer = ContactGroupExplorer
                            Action.OpenerType = Action.OpenerType.MenuItem
                            ' For ordinary jobs, the action identifies the clicked contact and
                            ' copies its shortcut parent fields unchanged.
                            If JobType <> Job.AttachCompanyToContact AndAlso JobType <> Job.AttachContactsToCompany Then
                                Action.Id = ContactItem.ContactId
                                Action.Name = ContactItem.DisplayName
                                Action.ShortcutParentTableId = ContactItem.ShortcutParentTableId
                                Action.ShortcutParentContactId = ContactItem.ShortcutParentContactId
                            ElseIf JobType = Job.AttachCompanyToContact Then 'Here -> attach company to contacts
                                ' #5.4.3.4-06 Enhance attach of company to person by implementing ribbon bar approach 10/08/2010
                                Dim Company As NodeBase = TryCast(ContactTree.SelectedNode.Tag, NodeBase)
                                'The Person Entity table id is 'AddressBookPerson'and the company is 'AddressBookOrganization'
                                'So the Shortcut in case of attach person to company is the person TableId.
                                Action.ShortcutParentTableId = TableId.AddressBookPerson
                                ' If the tree node's tag is not a NodeBase, for example
                                ' SearchArguments, ShortcutParentContactId stays unset while the
                                ' table id is still set.
                                If Company IsNot Nothing Then
                                    Action.ShortcutParentContactId = Company.Id
                                End If
                            ElseIf JobType = Job.AttachContactsToCompany Then
                                ' In the reverse direction, the first grid contact is treated as
                                ' the organization, and its ContactId becomes the shortcut parent.
                                ContactItem = Contacts(0)
                                Action.ShortcutParentTableId = TableId.AddressBookOrganization
                                Action.ShortcutParentContactId = ContactItem.ContactId
                            End If
                            ' ParentType is ContactSearchFolder for every job built here. ParentId
                            ' is 0 on both attach paths, because the tag lookup above is skipped
                            ' there.
                            Action.ParentId = ParentId
                            Action.ParentType = NodeType.ContactSearchFolder
                            If JobType <> Job.AttachCompanyToContact AndAlso JobType <> Job.AttachContactsToCompany Then
                                ' Maps the first contact's table to a folder NodeType and a Job.
                                ' Only Person and AddressBookOrganization are handled; another
                                ' table, or a button with no matching branch, leaves NodeType and
                                ' JobType at their defaults.
                                Select Case ContactItem.TableId
                                    Case TableId.Person
                                        NodeType = NodeType.WebUserGroupFolder
                                        'Person
                                        If ShowProperties Then
                                            JobType = Job.EditPerson_ShowPropertyDialog
                                        ElseIf DeleteIsClicked Then
                                            JobType = Job.Delete_removeContactFromSearchFolder
                                        ElseIf CreateDetachIsClicked Then
                                            Dim Person As ContactItem = Contacts(0)
                                            ' The detach choice reads only the first contact's
                                            ' ParentId. With two persons selected and the first
                                            ' having ParentId 12, the detach dialog job is chosen;
                                            ' with that person alone, the detach runs directly;
                                            ' with ParentId 0, the assign-company dialog is used.
                                            If Person.ParentId > 0 Then
                                                'Only enable create detach if it is possible to ceate a detach.
                                                '(Must be attached to primary and not to the same parent of current person)
                                                If Contacts.Count > 1 Then
                                                    JobType = Job.CreateDetachCompanyFromPerson_ShowPropertyDialog
                                                Else
                                                    JobType = Job.CreatedDetachCompanyFromPerson
                                                End If
                                            Else
                                                JobType = Job.CreateAssignCompanyToPerson_ShowPropertyDialog
                                            End If
                                        ElseIf EnableDisableIsClicked Then
                                            '5.4.4.1-03 Fix issue as cannot add Person to company if that person has not logged on. 01/07/2010
                                            If CType(ContactItem, GartaNia.Client.UserInterface.Contact.ContactGroupExplorerItem).Disabled Then
                                                JobType = Job.EnableContactFromUserGroup
                                            Else
                                                JobType = Job.DisableContactFromUserGroup
                                            End If
                                        End If
                                    Case TableId.AddressBookOrganization
                                        NodeType = NodeType.UserGroupFolder
                                        'Company
                                        If ShowProperties Then
                                            JobType = Job.EditCompany_ShowPropertyDialog
                                        ElseIf DeleteIsClicked Then
                                            JobType = Job.Delete_removeContactFromSearchFolder
                                        ElseIf CreatePersonToCompanyIsClicked Then
                                            ' Create person to company only has a branch for
                                            ' organizations; on a person it does nothing.
                                            JobType = Job.CreateAssignPersonToCompany_ShowPropertyDialog
                                        ElseIf CreateDetachIsClicked Then
                                            ' On a company, the detach button maps to the
                                            ' assign-company-to-person dialog rather than to a
                                            ' detach job.
                                            JobType = Job.CreateAssignCompanyToPerson_ShowPropertyDialog
                                        ElseIf EnableDisableIsClicked Then
                                            '5.4.4.1-03 Fix issue as cannot add Person to company if that person has not logged on. 01/07/2010
                                            If CType(ContactItem, GartaNia.Client.UserInterface.Contact.ContactGroupExplorerItem).Disabled Then
                                                JobType = Job.EnableContactFromUserGroup
                                            Else
                                                JobType = Job.DisableContactFromUserGroup
                                            End If
                                        End If
                                End Select
                            End If
                            Action.Type = NodeType
                            Action.Job = JobType

                            ' The configured ContactAction is wrapped in ActionModel.Action, which
                            ' runs the job on Execute.
                            Dim newaction = New ActionModel.Action(Action)
                            '5.4.8-07 Fix locate. 22/08/2016
                            If Not e Is Nothing AndAlso TypeOf e Is ContactLocateEventArgs Then
                                Me.Visible = True
                            End If
                            newaction.Execute()
                            ' After the job, a grid that still has rows but no selection gets its
                            ' last row selected and redrawn, so GetSelected has a contact for the
                            ' next click.
                            If ContactGroupExplorer.ItemsGridView.SelectedRows.Count = 0 And ContactGroupExplorer.ItemsGridView.Rows.Count > 0 Then
                                ContactGroupExplorer.ItemsGridView.Rows(ContactGroupExplorer.ItemsGridView.Rows.Count - 1).Selected = True
                                ContactGroupExplorer.ItemsGridView.Refresh()
                            End If
                    End Select
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reloads what the selected tree node shows. An empty tree or no selection does nothing,
        ''' and node types not listed below, such as LetterMailingLists or SearchResults, are
        ''' ignored.
        ''' </summary>
        Public Sub ABRefreshButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABRefreshButtonItem.Click, ABRefreshSearchButtonItem.Click
            '5.4.3.3-32 Allow add person to web user group even if user not logged on as person or user. 23/06/2010
            If ContactTree IsNot Nothing AndAlso ContactTree.Nodes.Count <> 0 AndAlso ContactTree.SelectedNode IsNot Nothing Then
                '5.4.4.5-30 Fix issue with Virtual Nodes under Related Project. 04/07/2011
                If ContactGroupExplorer.CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.RelatedProjectTree AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer.SelectedItems IsNot Nothing AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer.SelectedItems.Count > 0 Then
                    ContactGroupExplorer.RelatedProjectsTreeExplorer.RaiseEventRefreshNeeded()
                    Exit Sub
                End If
                Dim NodeType As ContactTypeTreeView.CurrentTypeNode = ContactTree.SelectedTypeNode
                '5.4.4-16 Allow default search canvas 24/05/2011
                Dim SelectedNode As Node = ContactTree.SelectedNode
                Select Case NodeType
                    Case ContactTypeTreeView.CurrentTypeNode.GartaNiaRoot
                        ' At the root, the tree is always reloaded, but the grid is reloaded only
                        ' when the tree is visible.
                        RefreshABTree(NodeType, False)
                        If ContactTree.Visible Then
                            RefreshContactExplorer(SelectedNode, False, String.Empty)
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.Administrators
                        If ContactTree.Visible Then
                            RefreshContactExplorer(SelectedNode, False, String.Empty)
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.AllUserAndUserGroups
                        If ContactTree.Visible Then
                            ' The explorer's current letter is passed back, so the refreshed grid
                            ' keeps the same first-letter view.
                            Dim CurrentChar = ContactGroupExplorer.CurrentChar
                            RefreshContactExplorer(SelectedNode, True, CurrentChar)
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.Company, ContactTypeTreeView.CurrentTypeNode.ContactGroup, ContactTypeTreeView.CurrentTypeNode.CreditNotes, ContactTypeTreeView.CurrentTypeNode.Invoices, ContactTypeTreeView.CurrentTypeNode.Orders, ContactTypeTreeView.CurrentTypeNode.Persons, ContactTypeTreeView.CurrentTypeNode.ShipViaCode, ContactTypeTreeView.CurrentTypeNode.Suppliers
                        If ContactTree.Visible Then
                            RefreshContactExplorer(SelectedNode, False, String.Empty)
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.UsersAndGroupsFoundBySearchStep1
                        ' The node's tag must be a SearchArguments here, or CType raises
                        ' InvalidCastException. Unlike most cases, this one runs even when the
                        ' tree is hidden.
                        Dim SearchArguments As SearchArguments = CType(SelectedNode.Tag, SearchArguments)
                        RefreshContactExplorer(-1, True, SearchArguments, False, "Show&First&Letter")
                    Case ContactTypeTreeView.CurrentTypeNode.AdministratorsGroup, ContactTypeTreeView.CurrentTypeNode.UserGroup, ContactTypeTreeView.CurrentTypeNode.WebUserGroup, ContactTypeTreeView.CurrentTypeNode.WebUsersNoGroup
                        ' Group folders refill the grid first and then the tree, without checking
                        ' tree visibility.
                        ContactGroupExplorer.FillGridWithUserGroups(ContactTypeTreeView.CurrentTypeNode.UserFoundBySearchResult)
                        RefreshABTree(NodeType, False)
                    Case ContactTypeTreeView.CurrentTypeNode.UserFoundBySearchResult
                        ' User search results only refresh the grid; the tree is not touched.
                        ContactGroupExplorer.RefreshGrid(False, "Show&First&Letter")
                    Case ContactTypeTreeView.CurrentTypeNode.Users
                        If ContactTree.Visible Then
                            RefreshContactExplorer(SelectedNode, False, String.Empty)
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.LetterMailingList
                        If ContactTree.Visible Then
                            ' The grid is filled with mailing lists before the tree is refreshed;
                            ' SearchCriteria below uses the opposite order.
                            ContactGroupExplorer.FillGridWithLetterMailingLists()
                            RefreshABTree(NodeType, False)
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.LetterMailingListEntry
                        If ContactTree.Visible Then
                            ' A single mailing-list entry only refreshes the entries grid, never
                            ' the tree.
                            ContactGroupExplorer.RefreshLetterMailingEntriesGrid()
                        End If
                    Case ContactTypeTreeView.CurrentTypeNode.SearchCriteria
                        If ContactTree.Visible Then
                            '5.4.5-96 fix order of execution to refresh address book folders. 04/03/2013
                            RefreshABTree(NodeType, False)
                            ContactGroupExplorer.FillGridWithSearchCriterias()
                        End If
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Creates a group for allowing users to log on 
        ''' </summary>
        Private Sub ABCreateGroupButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABCreateGroupButtonItem.Click
            ' Delegates straight to CreateGroup; no selection or node type is checked here.
            CreateGroup()
        End Sub

        ''' <summary>
        ''' Creates a web user and assigns it to the selected group (if any)
        ''' </summary>
        Private Sub ABCreateWebUserButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABCreateWebUserButtonItem.Click
            CreateWebUser()
        End Sub

        Private Sub ABDeleteUserButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABDeleteUserButtonItem.Click
            '5.4.3.3-39 Fix context menu to delete users so it leaves previously selected group attached
            DeleteUsers()
        End Sub

        ''' <summary>
        ''' Displays the add user to group dialog
        ''' </summary>
        ''' <remarks>Not used anymore ( 26/02/2013)</remarks>
        Private Sub ABAddUserToGroupButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABAddUserToGroupButtonItem.Click
            '5.4.4-4 remove this functionality from ribbon bar
            AddUserToGroup()
        End Sub

        Private Sub ABAttachGroupButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABAttachGroupButtonItem.Click
            ' Delegates to AttachGroup with no checks of its own.
            AttachGroup()
        End Sub

        Private Sub ABDetachGroupButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABDetachGroupButtonItem.Click
            ' Delegates to DetachGroup with no checks of its own.
            DetachGroup()
        End Sub

        ''' <summary>
        ''' Opens the vCard of the first selected contact only; with no explorer or an empty
        ''' selection, nothing runs.
        ''' </summary>
        Private Sub OpenVCardButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenVCardButtonItem.Click
            Dim Contact As ContactItemList
            If ContactGroupExplorer IsNot Nothing Then
                Contact = ContactGroupExplorer.GetSelected(True)
            End If
            If Contact IsNot Nothing AndAlso Contact.Count <> 0 Then
                '5.4.4.3-05 Allow vcard in visiting card notes feature. 28/07/2010
                Dim action As New ContactAction()
                action.Job = Job.LoadVcard
                action.Id = Contact(0).ContactId
                If action IsNot Nothing Then
                    Dim selectaction = New ActionModel.Action(action)
                    selectaction.Execute()
                End If
            End If
        End Sub

        ''' <summary>
        ''' A mailing-list node sends to the whole list. On an entry node, tree focus also sends to
        ''' the whole list, while grid focus sends only to the selected entry. Any other node sends
        ''' to the first selected grid contact.
        ''' </summary>
        Private Sub ABSendButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABSendButtonItem.Click
            Dim SelectedNodeType As ContactTypeTreeView.CurrentTypeNode = ContactTree.SelectedTypeNode
            If SelectedNodeType = ContactTypeTreeView.CurrentTypeNode.LetterMailingList Then
                SendMailToContactsOfLetterMailingList()
            ElseIf SelectedNodeType = ContactTypeTreeView.CurrentTypeNode.LetterMailingListEntry Then
                If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                    SendMailToContactsOfLetterMailingList()
                Else
                    SendMailToLetterMailingListEntry()
                End If
            Else
                Dim Contacts As ContactItemList
                If ContactGroupExplorer IsNot Nothing Then
                    Contacts = ContactGroupExplorer.GetSelected(True)
                End If
                Dim ContactItem As ContactItem
                If Contacts IsNot Nothing AndAlso Contacts.Count <> 0 Then
                    ContactItem = Contacts(0)
                    Dim JobType As GartaNia.Fundamentals.Enums.Job
                    Dim NodeType As GartaNia.Fundamentals.Enums.NodeType
                    ' Persons map to WebUserGroupFolder and organizations to UserGroupFolder, as
                    ' in ABPButtonItem_Click; other tables leave NodeType at its default.
                    Select Case ContactItem.TableId
                        Case TableId.Person
                            NodeType = NodeType.WebUserGroupFolder
                        Case TableId.AddressBookOrganization
                            NodeType = NodeType.UserGroupFolder
                    End Select

                    Dim Action As New ActionModel.ContactAction
                    Action.Tree = ContactTree
                    Action.Explorer = ContactGroupExplorer
                    Action.OpenerType = Action.OpenerType.MenuItem

                    Action.Id = ContactItem.ContactId
                    ' Unlike the shared handler, ParentId here is the contact's own ParentId, and
                    ' ParentType is always UserGroupFolder.
                    Action.ParentId = ContactItem.ParentId
                    Action.ParentType = NodeType.UserGroupFolder
                    Action.Type = NodeType
                    Action.Job = Job.SendMailToContact

                    Dim newaction = New ActionModel.Action(Action)
                    newaction.Execute()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Toggles primary-person status of the first selected contact: a primary contact is unset,
        ''' and any other is made primary.
        ''' </summary>
        Private Sub PrimaryPersonButtonItem_Click() Handles ABPrimaryPersonButtonItem.Click
            Dim Contact As ContactItemList
            If ContactGroupExplorer IsNot Nothing Then
                Contact = ContactGroupExplorer.GetSelected(True)
            End If
            If Contact IsNot Nothing AndAlso Contact.Count <> 0 Then
                Dim action As New ContactAction()

                '5.4.3.3-01 Fix set primary person query. 04/06/2010
                If Contact(0).IsPrimary Then
                    action.Job = Job.RemovePrimaryPerson
                Else
                    action.Job = Job.SetPrimaryPerson
                End If
                action.Id = Contact(0).ContactId
                ' The action gets the contact's parent id and the explorer along with the id and
                ' display name.
                action.ParentId = Contact(0).ParentId
                action.Name = Contact(0).DisplayName
                action.Explorer = ContactGroupExplorer
                If action IsNot Nothing Then
                    Dim selectaction = New ActionModel.Action(action)
                    selectaction.Execute()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Runs ToggleViewUser, and refreshes only when the action returns DialogResult.OK and the
        ''' Administrators node is selected; any other result or node leaves the grid as it was.
        ''' </summary>
        Private Sub ABHideUserButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABHideUserButtonItem.Click
            Dim Action As New ActionModel.GroupAction
            Action.Tree = ContactTree
            Action.Explorer = ContactGroupExplorer
            Action.OpenerType = Action.OpenerType.MenuItem
            Action.Job = Job.ToggleViewUser

            Dim ToggleResult As DialogResult = New ActionModel.Action(Action).Execute()
            If ToggleResult = Windows.Forms.DialogResult.OK AndAlso ContactGroupExplorer IsNot Nothing AndAlso ContactTree.SelectedTypeNode = ContactTypeTreeView.CurrentTypeNode.Administrators Then
                ' Without search arguments on the selected node, none of the three follow-up calls
                ' run. Otherwise the clear comes before RefreshGrid, and CheckUserRibbon runs
                ' last, after the grid is refilled.
                Dim SearchArguments As SearchArguments = ContactTree.GetSelectedSearchArguments
                If SearchArguments IsNot Nothing Then
                    ContactGroupExplorer.ClearFoundUsersBySearchArguments(SearchArguments)
                    ContactGroupExplorer.RefreshGrid(False, "")
                    CheckUserRibbon()
                End If
            End If
        End Sub

        Private Sub ABUserOpenVCardButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABUserOpenVCardButtonItem.Click
            Dim Action As New ActionModel.GroupAction
            Action.Tree = ContactTree
            Action.Explorer = ContactGroupExplorer
            Action.OpenerType = Action.OpenerType.MenuItem
            Dim Users As UserAndGroupItem() = AB_GetSelectedUsers()
            ' Requires exactly one selected user; zero or several leave the action unexecuted.
            If Users IsNot Nothing AndAlso Users.Length = 1 Then
                Dim user As UserAndGroupItem = Users(0)
                Action.Job = Job.LoadUserVcard
                Action.Id = user.Id
                If Action IsNot Nothing Then
                    Dim selectaction = New ActionModel.Action(Action)
                    selectaction.Execute()
                End If
            End If
        End Sub

        Private Sub AB_NewLetterMailingListButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AB_NewLetterMailingListButtonItem.Click
            CreateLetterMailingList()
        End Sub

        Private Sub ABSetPropertiesForMLContactsButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABSetPropertiesForMLContactsButtonItem.Click
            SetPropertiesOnLetterMailingListContacts()
        End Sub

        Private Sub ABSearchButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABRunSearchButtonItem.Click
            MyBase.MsgBox("Ta-Da", MsgBoxStyle.OkOnly, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Show dialog box to allow user to manage individual's responsibility for groups
        ''' </summary>
        Private Sub ABUserManageResponsibleRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABUserManageResponsibleRibbonButton.Click
            Dim Action As New ActionModel.GroupAction
            Action.Tree = ContactTree
            Action.Explorer = ContactGroupExplorer
            Action.OpenerType = Action.OpenerType.MenuItem
            Dim Selectedget As ContactTypeTreeView.CurrentTypeNode = ContactTree.SelectedTypeNode
            Dim NodeBase As NodeBase = ContactTree.GetSelectedNode
            ' Manage responsible runs on the Administrators node, or when the selected node is a
            ' GroupNode or VirtualNode; on other nodes the click does nothing.
            If Selectedget = ContactTypeTreeView.CurrentTypeNode.Administrators OrElse (NodeBase IsNot Nothing AndAlso (TypeOf NodeBase Is GroupNode OrElse TypeOf NodeBase Is VirtualNode)) Then
                Action.Job = Job.ManageResponsible
                Dim newaction = New ActionModel.Action(Action)
                newaction.Execute()
            End If
        End Sub


        Private Sub ABFilterValidContactsButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ABFilterValidContactsButtonItem.Click
            ' The click toggles Checked itself, which raises CheckedChanged and swaps the icon.
            ABFilterValidContactsButtonItem.Checked = Not ABFilterValidContactsButtonItem.Checked
            If ContactGroupExplorer IsNot Nothing Then
                ' A checked button passes False as the first include flag, and the remaining three
                ' flags are read back from the current LetterMailingFilter bits with a bitwise
                ' And.
                ContactGroupExplorer.LetterMailingFilter = LetterMailingList.GetFilter(Not ABFilterValidContactsButtonItem.Checked, CBool(ContactGroupExplorer.LetterMailingFilter And LetterMailingFilter.IncludeContactsWithoutEmailAddress), CBool((ContactGroupExplorer.LetterMailingFilter And LetterMailingFilter.IncludeContactsWithoutValidGartaNiaMessageAddress)), CBool((ContactGroupExplorer.LetterMailingFilter And LetterMailingFilter.IncludeMarketingBlockedContacts)))
                ContactGroupExplorer.ApplyLetterMailingFilter()
            End If
        End Sub

        Private Sub ABFilterValidContactsButtonItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ABFilterValidContactsButtonItem.CheckedChanged
            ' Keeps the icon in step with Checked, whether it changed through a click or from
            ' code.
            If ABFilterValidContactsButtonItem.Checked Then
                ABFilterValidContactsButtonItem.Image = LettermailingFilter_CheckedIcon
            Else
                ABFilterValidContactsButtonItem.Image = LettermailingFilter_UnCheckedIcon
            End If
        End Sub

        Private Sub ABFilterContactsWithoutAddressButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABFilterContactsWithoutAddressButtonItem.Click
            ' Clicking an unchecked button makes it checked, so the address flag below is passed
            ' as False.
            ABFilterContactsWithoutAddressButtonItem.Checked = Not ABFilterContactsWithoutAddressButtonItem.Checked
            If ContactGroupExplorer IsNot Nothing Then
                ' Checked state drives only the second include flag; the first, third and fourth
                ' come from the current filter bits, and ApplyLetterMailingFilter then reapplies
                ' the combined value.
                ContactGroupExplorer.LetterMailingFilter = LetterMailingList.GetFilter(CBool(ContactGroupExplorer.LetterMailingFilter And LetterMailingFilter.IncludeContactsWithoutValidEmailAddress), Not ABFilterContactsWithoutAddressButtonItem.Checked, CBool(ContactGroupExplorer.LetterMailingFilter And LetterMailingFilter.IncludeContactsWithoutValidGartaNiaMessageAddress), CBool(ContactGroupExplorer.LetterMailingFilter And LetterMailingFilter.IncludeMarketingBlockedContacts))
                ContactGroupExplorer.ApplyLetterMailingFilter()
            End If
        End Sub

#End Region

    End Class
End Namespace

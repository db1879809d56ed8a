' Partial code of the explorer form for the Address Book ribbon tab. It moves the contact explorer
' to a given contact or user, removes or selects rows in its bound grid, and rebuilds the tab's
' ribbon from the current tree node, focus and grid selection. The locate methods switch to the
' tab, pick the right tree node and refresh the grid. While they do, AB_RefreshAllowed is held
' False and ContactGroupExplorer.ContactIdFromDno carries the target id. Both are reset in a
' Finally block before SelectItem runs. CheckABRibbonButtons only does its work when no live
' ExecutingManager has been registered through SetCheckABRibbonButtonsManager.
Imports System.ComponentModel
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Actions
Imports GartaNia.Client.Common
Imports GartaNia.Client.MyCore
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Document
Imports GartaNia.Client.UserInterface.Document.BaseDocument
Imports GartaNia.Client.UserInterface.Email
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.DocumentModel
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Model.Feature
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Client.UserInterface.General
Imports GartaNia.Client.UserInterface.Project

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable



#Region "Address Book tab"


        ''' <summary>
        ''' Brings the Address Book tab forward and selects the given contact in the explorer grid.
        ''' A Company goes to the company view and any other contact goes to the person view. If the
        ''' row cannot be selected after the refresh, a localized warning naming the contact is
        ''' shown.
        ''' </summary>
        Public Sub AB_LocateContact(contact As GartaNia.Fundamentals.Model.AddressBook.Contact)
            If DnoExists Then
                DNOProcessed = True
            End If

            ' AB_IsLocked is True only while the tab item is checked, and is released straight
            ' after, so it covers the tab switch alone and not the refresh below.
            AB_IsLocked = True
            AddressBookRibbonTabItem.Checked = True
            AB_IsLocked = False
            ' The radio button and the saved explorer view must match the contact kind before the
            ' tree node is located, because the refresh below loads that view.
            If TypeOf contact Is Company Then
                ContactGroupExplorer.SetCheckedRadioButton(ContactTableId.Company)
                ContactGroupExplorer.SaveAbExplorerView(SettingDropDownItemNew.TreeExplorerView.CompanyExplorerView, False)
            Else
                ContactGroupExplorer.SetCheckedRadioButton(ContactTableId.ContactPerson)
                ContactGroupExplorer.SaveAbExplorerView(SettingDropDownItemNew.TreeExplorerView.PersonExplorerView, False)
            End If
            Dim prevSteps As Integer = 0
            ' Refresh is blocked for the whole locate sequence. The Finally block restores it even
            ' if locating or refreshing throws.
            AB_RefreshAllowed = False
            Try
                EnsureContactExplorerIsAddedToTheForm()
                Dim id As Integer = ContactTree.GetSelectedNodeId()
                ' Selects the tree node for the contact's type. RefreshContactExplorer then reads
                ' ContactTree.SelectedNode, so this call must come first.
                AB_LocateContactTypeNode(contact.ContactTypeId)
                ' The target id is exposed to the explorer only during the refresh below. It is
                ' cleared to 0 in Finally so later refreshes are not steered toward this contact.
                ContactGroupExplorer.ContactIdFromDno = contact.ContactId

                ContactGroupExplorer.CurrentChar = contact.FirstLetter
                ' Loads the grid for the selected node, filtered to the contact's first letter,
                ' which was also stored as CurrentChar just above.
                RefreshContactExplorer(ContactTree.SelectedNode, True, contact.FirstLetter)
                ContactGroupExplorer.CanGenerateEvent = True
            Finally
                AB_RefreshAllowed = True
                ContactGroupExplorer.ContactIdFromDno = 0
            End Try
            If prevSteps > 0 Then ContactGroupExplorer.ExpandContact(prevSteps)
            ' Runs after the Finally block, so refresh is allowed again and ContactIdFromDno is
            ' already 0. The node type is derived from the contact's TableId. False means no
            ' matching row could be selected.
            Dim result As Boolean = ContactGroupExplorer.SelectItem(contact.ContactId, contact.TableId.TableIdToNodeType(True), 0, 0)
            ContactGroupExplorer.Focus()
            ContactGroupExplorer.FocusGrid()
            If Not result Then
                Dim msg As String = Label.GetLabel("@General_UnableSelectContactInGrid", contact.DisplayName)
                MsgBox(msg, MsgBoxStyle.Exclamation, Label.GetLabel("@General_GartaNia"), Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Same flow as AB_LocateContact but for a user. It always targets the all-users node and
        ''' does not filter by letter, so the whole user list is refreshed.
        ''' </summary>
        Public Sub AB_LocateUser(user As GartaNia.Fundamentals.Model.Users.User)
            If DnoExists Then
                DNOProcessed = True
            End If

            AB_IsLocked = True
            AddressBookRibbonTabItem.Checked = True
            AB_IsLocked = False

            AB_RefreshAllowed = False
            Try
                EnsureContactExplorerIsAddedToTheForm()
                ' Selects the all-users node before the grid refresh, so the grid loads users and
                ' not the previously selected node.
                AB_LocateAllUsersNode()

                ' UserId is placed in the same ContactIdFromDno slot that contacts use. It is
                ' cleared to 0 in Finally once the refresh is done.
                ContactGroupExplorer.ContactIdFromDno = user.UserId
                ContactGroupExplorer.RefreshGrid(False, "")

            Finally
                AB_RefreshAllowed = True
                ContactGroupExplorer.ContactIdFromDno = 0
            End Try
            ' Selection is looked up with the fixed NodeType.ContactUser, not a type derived from
            ' a table id as for contacts.
            Dim result As Boolean = ContactGroupExplorer.SelectItem(user.UserId, NodeType.ContactUser, 0, 0)
            ContactGroupExplorer.Focus()
            ContactGroupExplorer.FocusGrid()
            If Not result Then
                Dim msg As String = Label.GetLabel("@General_UnableSelectUserX", user.UserName)
                MsgBox(msg, MsgBoxStyle.Exclamation, Label.GetLabel("@General_GartaNia"), Nothing)
            End If
        End Sub
        ''' <summary>
        ''' Does nothing when the contact explorer has not been created yet.
        ''' </summary>
        Public Sub AB_ShowAll()
            If (Not ContactGroupExplorer Is Nothing) Then
                ContactGroupExplorer.ShowAll()
            End If
        End Sub

        ''' <summary>
        ''' Forwards the contact id to the explorer. It is skipped silently when no explorer exists.
        ''' </summary>
        Public Sub AB_LocateShortcut(contactId As Integer)
            If (Not ContactGroupExplorer Is Nothing) Then
                ContactGroupExplorer.LocateShortcut(contactId)
            End If
        End Sub

        ''' <summary>
        ''' Removes the first ContactItem whose ContactId equals id from the explorer's binding
        ''' source. Entries of other types are skipped. Expects ContactGroupExplorer to be set.
        ''' </summary>
        Public Sub AB_RemoveExplorerItem(id As Integer)
            ' The upper bound is fixed when the loop starts, so the loop must stop right after one
            ' removal. Otherwise the indexes would shift and the last index would be out of range.
            For idx As Integer = 0 To ContactGroupExplorer.ContactItemListBindingSource.Count - 1
                If TypeOf ContactGroupExplorer.ContactItemListBindingSource(idx) Is ContactItem Then
                    If DirectCast(ContactGroupExplorer.ContactItemListBindingSource(idx), ContactItem).ContactId = id Then
                        ContactGroupExplorer.ContactItemListBindingSource.RemoveAt(idx)
                        Exit For
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Selects every grid row whose bound ContactItem has the given ContactId and deselects the
        ''' other ContactItem rows. Rows holding other item types keep their selection state.
        ''' </summary>
        Public Sub AB_SelectExplorerItem(id As Integer)
            For idx As Integer = 0 To ContactGroupExplorer.ContactItemListBindingSource.Count - 1
                If TypeOf ContactGroupExplorer.ContactItemListBindingSource(idx) Is ContactItem Then
                    If DirectCast(ContactGroupExplorer.ContactItemListBindingSource(idx), ContactItem).ContactId = id Then
                        ' Assumes grid row idx shows binding source item idx. Because the loop
                        ' does not stop at the first match, duplicate ids all end up selected.
                        ContactGroupExplorer.ItemsGridView.Rows(idx).Selected = True
                    Else
                        ContactGroupExplorer.ItemsGridView.Rows(idx).Selected = False
                    End If
                End If
            Next
        End Sub

#End Region

#Region "Public Properties"

#End Region

#Region "Properties"
        ''' <summary>
        ''' The ExecutingManager that CheckABRibbonButtons checks. While this manager is live, the
        ''' ribbon update is skipped entirely.
        ''' </summary>
        Public ReadOnly Property CheckABRibbonButtonsManager As ExecutingManager
            Get
                Return _CheckABRibbonButtonsManager
            End Get
        End Property

        ''' <summary>
        ''' A new manager is stored only when none is held or the held one is disposed. A live
        ''' manager is never replaced, and the argument is then ignored.
        ''' </summary>
        Public Sub SetCheckABRibbonButtonsManager(refreshManager As ExecutingManager)
            If _CheckABRibbonButtonsManager Is Nothing OrElse _CheckABRibbonButtonsManager.IsDisposed Then
                _CheckABRibbonButtonsManager = refreshManager
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the Address Book ribbon from the selected tree node type, whether the tree has
        ''' focus, and the grid selection. It returns early when a live manager exists or another
        ''' ribbon tab is selected. Each branch hands off to a Check...Ribbon method. After that,
        ''' the search, permission and advanced-search bars are positioned and the panel layout is
        ''' recalculated.
        ''' </summary>
        Public Sub CheckABRibbonButtons()
            If (CheckABRibbonButtonsManager Is Nothing OrElse CheckABRibbonButtonsManager.IsDisposed) Then

                ' Ribbon state is computed only for the visible Address Book tab.
                If GetRibbonTabEnumItemByMainRibbonSelectedTab() <> RibbonTabEnumItem.AddressBookRibbonTabItem Then
                    Return
                End If

                Dim selectionInfo As ExplorerSelectionInfo
                If Not ContactGroupExplorer Is Nothing Then
                    selectionInfo = ContactGroupExplorer.GetExplorerSelectionInfo()
                End If
                ' Reset here and raised again near the end only if the permissions bar is shown.
                ' This flag is passed on to the layout recalculation.
                NeedRecalcRibbonPanel = False

                ' ResetAddressBookRibbon is skipped when the explorer asks to ignore ribbon
                ' checks. The buttons then keep their current state and the branches below change
                ' them.
                If Not ContactGroupExplorer Is Nothing AndAlso Not ContactGroupExplorer.IgnoreCheckABRibbonButtons Then
                    ResetAddressBookRibbon()
                End If

                ' Set properties for AB tab
                Dim abType As UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode = ContactTree.SelectedTypeNode
                Dim isCompaniesNode As Boolean = abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Companies
                Dim isPeopleNode As Boolean = abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Persons

                Dim vcSelectedItems As List(Of Object) = Nothing
                ' Grid objects are read only when the tree lacks focus. Otherwise vcSelectedItems
                ' stays Nothing, and FixDeleteButtonLabel receives Nothing.
                If Not ContactTree.Focused Then
                    vcSelectedItems = GetSelectedObjects()
                    ' With two or more items selected, a user among them disables the vCard
                    ' button. The method then exits, skipping all remaining ribbon setup and the
                    ' panel recalculation.
                    If Not vcSelectedItems Is Nothing AndAlso vcSelectedItems.Count > 1 Then
                        For Each o In vcSelectedItems
                            If TypeOf o Is UserAndGroupItem AndAlso DirectCast(o, UserAndGroupItem).TableId = ContactTableId.User Then
                                ABUserOpenVCardButtonItem.Enabled = False
                                Exit Sub
                            End If
                        Next
                    End If
                End If

                'Change Delete button text depending on context

                FixDeleteButtonLabel(vcSelectedItems)

                ' Enables the related-items and view buttons only for node types outside this
                ' list, such as Companies, Persons, LocalGroup, None and Root. For None and Root
                ' the two related buttons still end up disabled by the Contains check.
                If Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Users AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.PersonContactItems AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.CompanyContactItems AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.PersonContacts AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Groups AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.CompanyContacts AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Telephone AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Mobile AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Fax AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Email AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Web AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.DisplayName AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Keywords AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.DefaultAddresses AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Postal AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LetterMailingLists AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LetterMailingList AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.FastSearch AndAlso
                    Not abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.AdvancedSearch Then
                    ' Update related projects
                    ABShowRelatedProjectsButtonItem.Enabled = Not ContactGroupExplorer Is Nothing AndAlso ContactGroupExplorer.AllowShowRelatedProjects AndAlso
                        Not {UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.None, UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Root}.Contains(abType)

                    ' Update related documents
                    ABShowRelatedDocumentsButtonItem.Enabled = Not ContactGroupExplorer Is Nothing AndAlso ContactGroupExplorer.AllowShowRelatedDocuments AndAlso
                        Not {UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.None, UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Root}.Contains(abType)

                    ' Both view buttons are enabled unconditionally on this path.
                    ABContactViewsButtonItem.Enabled = True


                    ABCompanyViewsButtonItem.Enabled = True
                End If

                ' The feature ad is tied to the related-documents button only while that button is
                ' enabled.
                If ABShowRelatedDocumentsButtonItem.Enabled Then MyApplication.ShowFeatureAd(FeatureEnum.RelatedDocuments, ABShowRelatedDocumentsButtonItem, Me)


                ' Ribbon panels are chosen from the tree item type mapped from abType. This step
                ' is skipped when no tree node is selected.
                If Not ContactTree.SelectedNode Is Nothing Then
                    Dim selectedTreeNode As TreeItemType = ConvertCurrentTypeNodeToTreeItemType(abType)
                    ShowRibbonPanels(selectedTreeNode, abType)
                End If

                Dim selectedContactItems As ContactItemList = Nothing
                If Not ContactGroupExplorer Is Nothing Then
                    selectedContactItems = ContactGroupExplorer.GetSelected(True)
                End If
                ' If no explorer exists, selectionInfo stays Nothing and focusedControl takes the
                ' enum's default value, so the grid-focus checks below fail.
                Dim focusedControl As ExplorerSelectionInfo.TypeOfFocus
                If Not selectionInfo Is Nothing Then
                    focusedControl = selectionInfo.FocusedControl
                Else
                    focusedControl = Nothing
                End If


                ' Shown by default. Only the user, field and letter-mailing-list branches below
                ' hide it.
                ABEnableDisableContactButtonItem.Visible = True
                ' With the tree focused, group-like nodes use the group root ribbon. Only this
                ' first test includes LocalGroup, so a LocalGroup node with the tree unfocused
                ' matches no branch here.
                If (abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.PersonContactItems OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Groups OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LocalGroup OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.CompanyContactItems OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.PersonContacts) AndAlso
                    Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
                    CheckGroupRootRibbon()
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.PersonContactItems OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Groups OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.CompanyContactItems OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.PersonContacts Then
                    ' Same group node types as above, but with focus outside the tree, so the
                    ' ribbon acts on the selected group contents.
                    CheckGroupRibbon()
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Users AndAlso
                    Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
                    ' The Users node with the tree focused is treated like a group.
                    CheckGroupRibbon()
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Users OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.CompanyContacts OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Telephone OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Fax OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Mobile OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Email OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Web OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.DisplayName OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Keywords OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.DefaultAddresses OrElse
                    abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Postal Then

                    ' For users and contact field nodes, the group ribbon is used when a group is
                    ' selected. Otherwise the user ribbon is used, and the group ribbon is applied
                    ' after it for the virtual all-users node.
                    ABEnableDisableContactButtonItem.Visible = False
                    If GetSelectedGroup() IsNot Nothing Then
                        CheckGroupRibbon()
                    Else
                        CheckUserRibbon()
                        If UI.GartaniaTreeView.ContactTypeTreeView.IsNodeVirtualAndAllUsers(ContactTree.SelectedNode) Then
                            CheckGroupRibbon()
                        End If
                    End If
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LetterMailingLists Then
                    ABEnableDisableContactButtonItem.Visible = False
                    ' Tree focus decides whether the ribbon acts on the list collection or on a
                    ' single list.
                    If Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
                        CheckLetterMailingListRootRibbon()
                    Else
                        CheckLetterMailingListRibbon()
                    End If
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.LetterMailingList Then
                    ABEnableDisableContactButtonItem.Visible = False
                    ' On a single list node, tree focus selects the list ribbon and grid focus
                    ' selects the entry ribbon.
                    If Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
                        CheckLetterMailingListRibbon()
                    Else
                        CheckLetterMailingListEntryRibbon()
                    End If
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Companies Then
                    ' Contact ribbons apply only when the grid has focus and holds a selection.
                    ' Otherwise the generic contact-type ribbon is used.
                    If focusedControl = ExplorerSelectionInfo.TypeOfFocus.MainGrid AndAlso Not selectedContactItems Is Nothing AndAlso selectedContactItems.Count > 0 Then
                        ' Counts consecutive pairs with equal TableId and ContactId. For example,
                        ' 3 rows of the same contact give cnt = 2 = Count - 1 and are handled as
                        ' one contact. If the third row differs, the loop exits with cnt = 1 and
                        ' the multi-contact ribbon is used.
                        If selectedContactItems.Count > 1 Then
                            Dim cnt As Integer = 0
                            For i As Integer = 1 To selectedContactItems.Count - 1
                                If selectedContactItems(i).TableId <> selectedContactItems(i - 1).TableId OrElse
                                    selectedContactItems(i).ContactId <> selectedContactItems(i - 1).ContactId Then
                                    Exit For
                                End If
                                cnt += 1
                            Next
                            If cnt = selectedContactItems.Count - 1 Then
                                CheckContactRibbon(selectedContactItems, isCompaniesNode, isPeopleNode)
                            Else
                                CheckMultiplyContactsRibbon(selectedContactItems)
                            End If
                        Else
                            CheckContactRibbon(selectedContactItems, isCompaniesNode, isPeopleNode)
                        End If
                    Else
                        CheckContactTypeRibbon()
                    End If
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.Persons Then
                    ' Unlike Companies, several selected persons always use the searched-contacts
                    ' ribbon. Without grid focus or a selection, no contact ribbon is applied.
                    If focusedControl = ExplorerSelectionInfo.TypeOfFocus.MainGrid AndAlso Not selectedContactItems Is Nothing AndAlso selectedContactItems.Count > 0 Then
                        If selectedContactItems.Count > 1 Then
                            CheckMultiplySearchedContactsRibbon(selectedContactItems)
                        Else
                            CheckContactRibbon(selectedContactItems, isCompaniesNode, isPeopleNode)
                        End If
                    End If
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.FastSearch Or abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.AdvancedSearch Then
                    ' The send, action and create bars are hidden after the search ribbon is set,
                    ' so on search nodes they stay hidden.
                    CheckABSearchRibbon(abType, focusedControl)
                    ABSendRibbonBar.Visible = False
                    ABActionRibbonBar.Visible = False
                    ABCreateRibbonBar.Visible = False
                ElseIf abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.None Then
                    ' On the None node with the grid focused, the address book permissions button
                    ' is enabled. Its visibility is decided further down.
                    If Not ContactTree.Focused Then
                        ABAddressBookPermissionsButtonItem.Enabled = True
                    End If
                    If Not ContactGroupExplorer Is Nothing Then
                        ContactGroupExplorer.ABColumnViewButtonItem.Visible = ContactGroupExplorer.ABExplorerViewButtonAllowed()
                    End If

                    ' Or evaluates both permission checks. The CVR button is visible whenever the
                    ' CVR link module is licensed, but enabled only if creating a company is also
                    ' permitted.
                    Dim canCreateCompany As Boolean = (HasABPermission(8003) Or GartaNia.Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed())
                    Dim isCvrAllowed As Boolean = MyApplication.License.HasModule(GartaNia.Fundamentals.Model.License.LicenseType.GartaNiaCvrLink)
                    ABCreateCompanyFromCVRButtonItem.Enabled = (isCvrAllowed AndAlso canCreateCompany)
                    ABCreateCompanyFromCVRButtonItem.Visible = isCvrAllowed
                End If


                ' The search bar is both hidden and disabled on every node type except the two
                ' search nodes.
                If Not (abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.FastSearch Or abType = UI.GartaniaTreeView.ContactTypeTreeView.CurrentTypeNode.AdvancedSearch) Then
                    ABSearchRibbonBar.Visible = False
                    ABSearchRibbonBar.Enabled = False
                End If

                ABActionSearchPropContainer.Visible = True
                TopTableLayoutPanel.Visible = True
                TopTableLayoutPanel.Refresh()
                ' The permissions bar and the advanced-search bar get fixed x positions before
                ' RecalcRibbonPanel lays out the panel.
                ABPermissionsRibbonBar.Location = New Point(1200, 0)
                ' Reads the current user's value of the security permission setting. Advanced mode
                ' is needed, together with permission 8008, for the address book permissions
                ' button.
                Dim isAdvancedPermissions As Boolean = (CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.SecuritySecurityPermissions).Value, DropDownValueNew).Value(TypeSetting.CurrentUser) = SettingDropDownItemNew.SecurityPermission.Advanced)

                ABModulePermissionsButtonItem.Visible = GeneralPermission.HasPermission(5003)
                ABAddressBookPermissionsButtonItem.Visible = GeneralPermission.HasPermission(8008) AndAlso isAdvancedPermissions
                ' The permissions bar is shown if at least one of its two buttons is visible.
                ABPermissionsRibbonBar.Visible = ABModulePermissionsButtonItem.Visible Or ABAddressBookPermissionsButtonItem.Visible

                ' Only raises the flag cleared earlier. It never lowers a value set by a method
                ' called in between.
                NeedRecalcRibbonPanel = NeedRecalcRibbonPanel Or ABPermissionsRibbonBar.Visible
                ABAdvancedSearchRibbonBar.Location = New Point(2000, 0)
                ABAdvancedSearchRibbonBar.Visible = True


                ' Recalculates the Address Book panel layout after all visibility changes. The
                ' early exit for selections containing users skips this call.
                RecalcRibbonPanel(AddressRibbonPanel, Nothing, True, False, True)
            End If
        End Sub
#End Region

#Region "Variables"

#End Region

#Region "Functions"



#End Region

#Region "UI Events"

#End Region

    End Class
End Namespace

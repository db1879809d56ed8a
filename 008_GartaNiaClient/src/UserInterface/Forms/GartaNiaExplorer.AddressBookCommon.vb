' Handles the address-book side of the explorer form: it finds and selects nodes in the contact
' tree (contact types, user/local/AD/Entra ID groups, letter-mailing lists and saved searches),
' turns the grid selection into node objects, syncs the letter-mailing filter buttons, and
' responds to ribbon clicks. The state these methods share is ContactTree and
' ContactGroupExplorer, and most lookups quietly do nothing when the tree is missing or empty.
' Contact types are looked up among the children of the first root node, and saved searches under
' the search-result root. Ribbon handlers fill a ContactAction with a Job and identifying fields,
' wrap it in an Action and call Execute, so the real work happens in the action model.
Imports DevComponents.AdvTree
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.LetterMailing

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region "AddressBook"

#Region "Common Address Book function"
        ''' <summary>
        ''' Works in one of two modes. With findSearchResultNode False it scans only the direct
        ''' children of the first root node for a ContactTypeItemNode tag with a matching Id, and
        ''' lSearchArguments is ignored. With True, contactTypeId is ignored and it scans the
        ''' search-result root for a tag equal to lSearchArguments. The first match wins, and
        ''' Nothing is returned for an empty tree, a missing search root or no match.
        ''' </summary>
        Public Function FindContactTypeNodeByContactTypeId(ByVal contactTypeId As Integer, ByVal findSearchResultNode As Boolean, ByVal lSearchArguments As SearchArguments) As Node
            If ContactTree Is Nothing OrElse ContactTree.Nodes.Count <= 0 Then Return Nothing
            If Not findSearchResultNode Then
                For Each n As Node In ContactTree.Nodes(0).Nodes
                    If TypeOf n.Tag Is ContactTypeItemNode AndAlso CType(n.Tag, ContactTypeItemNode).Id = contactTypeId Then
                        Return n
                    End If
                Next
            Else
                Dim rsn As Node = ContactTree.GetRootNodeForSearchResult()
                If rsn Is Nothing OrElse rsn.Nodes Is Nothing Then Return Nothing
                For Each n As Node In rsn.Nodes
                    If TypeOf n.Tag Is SearchArguments AndAlso CType(n.Tag, SearchArguments).Equals(lSearchArguments) Then
                        Return n
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the search root by scanning the top-level nodes for a String tag of "RootSearch"
        ''' rather than calling GetRootNodeForSearchResult. It then selects the first child whose
        ''' SearchArguments tag is equal. It only changes the selection and does not refresh the
        ''' ribbon icons. With no root, no children or no match, the selection stays as it was.
        ''' </summary>
        Public Sub SetContactTypeNodeBySearchArguments(ByVal serchArguments As SearchArguments)
            If ContactTree Is Nothing OrElse ContactTree.Nodes.Count = 0 Then Return
            Dim rootSearch As Node = Nothing
            For Each n As Node In ContactTree.Nodes
                If Not n.Tag Is Nothing AndAlso TypeOf n.Tag Is String AndAlso CStr(n.Tag) = "RootSearch" Then
                    rootSearch = n
                    Exit For
                End If
            Next
            If rootSearch Is Nothing OrElse rootSearch.Nodes Is Nothing OrElse rootSearch.Nodes.Count = 0 Then Return
            For Each n As Node In rootSearch.Nodes
                If TypeOf n.Tag Is SearchArguments AndAlso CType(n.Tag, SearchArguments).Equals(serchArguments) Then
                    ContactTree.SelectedNode = n
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Searches only the direct children of the first root node. The ribbon icons are refreshed
        ''' only when a match is found, and only after SelectedNode has been assigned. If nothing
        ''' matches, both the selection and the ribbon are left unchanged.
        ''' </summary>
        Public Sub SetContactTypeNodeByContactTypeId(ByVal contactTypeId As Integer)
            If ContactTree Is Nothing Then Return
            If ContactTree.Nodes.Count <= 0 Then Return
            For Each n As Node In ContactTree.Nodes(0).Nodes
                If TypeOf n.Tag Is ContactTypeItemNode AndAlso CType(n.Tag, ContactTypeItemNode).Id = contactTypeId Then
                    ContactTree.SelectedNode = n
                    SetABRibbonIcons(ContactTree.GetSelectedContactType)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Expands the user-group root first if it is collapsed, so the child it selects is shown.
        ''' Only direct children with a GroupNode tag are compared by Id. No match leaves the
        ''' current selection in place.
        ''' </summary>
        Public Sub SetUserGroupNodeById(ByVal id As Integer)
            If ContactTree Is Nothing Then Return
            Dim usergroupRoot As Node = ContactTree.GetUserGroupRootNode()
            If usergroupRoot Is Nothing Then Return
            If Not usergroupRoot.Expanded Then usergroupRoot.Expand()
            For Each n As Node In usergroupRoot.Nodes
                If TypeOf n.Tag Is GroupNode AndAlso CType(n.Tag, GroupNode).Id = id Then
                    ContactTree.SelectedNode = n
                    Exit For
                End If
            Next
        End Sub
        ''' <summary>
        ''' Follows the same expand-then-select pattern as the user-group lookup, under the
        ''' local-group root.
        ''' </summary>
        Public Sub SetLocalGroupNodeById(ByVal id As Integer)
            If ContactTree Is Nothing Then Return
            Dim localgroupRoot As Node = ContactTree.GetLocalGroupRootNode
            If localgroupRoot Is Nothing Then Return
            If Not localgroupRoot.Expanded Then localgroupRoot.Expand()
            For Each n As Node In localgroupRoot.Nodes
                If TypeOf n.Tag Is GroupNode AndAlso CType(n.Tag, GroupNode).Id = id Then
                    ContactTree.SelectedNode = n
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Follows the same expand-then-select pattern under the AD group root. Group ids are
        ''' compared only within this root, so the same id under another root is never picked.
        ''' </summary>
        Public Sub SetADGroupNodeById(ByVal id As Integer)
            If ContactTree Is Nothing Then Return
            Dim adGroupRoot As Node = ContactTree.GetADGroupRootNode
            If adGroupRoot Is Nothing Then Return
            If Not adGroupRoot.Expanded Then adGroupRoot.Expand()
            For Each n As Node In adGroupRoot.Nodes
                If TypeOf n.Tag Is GroupNode AndAlso CType(n.Tag, GroupNode).Id = id Then
                    ContactTree.SelectedNode = n
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same pattern under the Entra ID group root, even though the local variable
        ''' carries the AD name.
        ''' </summary>
        Public Sub SetEntraIdGroupNodeById(ByVal id As Integer)
            If ContactTree Is Nothing Then Return
            Dim adGroupRoot As Node = ContactTree.GetEntraIdGroupRootNode
            If adGroupRoot Is Nothing Then Return
            If Not adGroupRoot.Expanded Then adGroupRoot.Expand()
            For Each n As Node In adGroupRoot.Nodes
                If TypeOf n.Tag Is GroupNode AndAlso CType(n.Tag, GroupNode).Id = id Then
                    ContactTree.SelectedNode = n
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same expand-then-select pattern under the letter-mailing-list root, matching on
        ''' LetterMailingListNode tags instead of GroupNode.
        ''' </summary>
        Public Sub SetLetterMailingListNodeById(ByVal id As Integer)
            If ContactTree Is Nothing Then Return
            Dim ListRoot As Node = ContactTree.GetLetterMailingListRootNode()
            If ListRoot Is Nothing Then Return
            If Not ListRoot.Expanded Then ListRoot.Expand()
            For Each n As Node In ListRoot.Nodes
                If TypeOf n.Tag Is LetterMailingListNode AndAlso CType(n.Tag, LetterMailingListNode).Id = id Then
                    ContactTree.SelectedNode = n
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns Nothing, not an empty list, when the explorer is missing or hidden. It returns
        ''' an empty list when the explorer is visible but no rows are selected. Selected rows are
        ''' collapsed by ContactId, so if two rows share an id, only the first row seen produces a
        ''' node. Parent is filled with the contact type id, not a node id.
        ''' </summary>
        Public Function ABGetSelectedNodes() As List(Of NodeBase)
            If ContactGroupExplorer Is Nothing OrElse Not ContactGroupExplorer.Visible Then Return Nothing
            Dim lResultDistionary As New Dictionary(Of Integer, NodeBase)
            For Each l_dgSelectedRow As DataGridViewRow In ContactGroupExplorer.ItemsGridView.SelectedRows
                ' Uses the grid row index directly as an index into the binding source, which
                ' relies on grid row i showing binding-source item i.
                Dim lContactItemList As ContactItem = CType(ContactGroupExplorer.ContactItemListBindingSource.Item(l_dgSelectedRow.Index), ContactItem)
                If Not lResultDistionary.ContainsKey(lContactItemList.ContactId) Then
                    Dim n As NodeBase
                    Select Case lContactItemList.TableId
                        Case TableId.Person : n = PersonNode.Create(My.MyApplication.Provider)
                        Case TableId.Company : n = CompanyNode.Create(My.MyApplication.Provider)
                        ' Any table other than Person or Company throws. A single unsupported row
                        ' in the selection therefore fails the whole call, and no partial list is
                        ' returned.
                        Case Else : Throw New Exception("Not implement for this type node")
                    End Select
                    If n IsNot Nothing Then
                        n.Id = lContactItemList.ContactId
                        n.Name = lContactItemList.DisplayName
                        n.Parent = lContactItemList.ContactTypeId
                        n.ParentNodeType = GartaNia.Fundamentals.Enums.NodeType.NotDefined
                        lResultDistionary.Add(n.Id, n)
                    End If
                End If
                lContactItemList = Nothing
            Next
            ' Copies the de-duplicated nodes out of the dictionary into the list that callers
            ' receive.
            Dim lResult As List(Of NodeBase) = New List(Of NodeBase)
            For Each n As NodeBase In lResultDistionary.Values
                lResult.Add(n)
            Next
            Return lResult
        End Function

        ''' <summary>
        ''' Gets or creates the saved-search node for the given arguments and moves it to the end of
        ''' the search root. It throws for null arguments, an empty tree or a missing search root.
        ''' Example: with saved searches A, B, C, a call with arguments equal to A leaves the order
        ''' B, C, A and returns A's existing node. A call with new arguments D appends a fresh node,
        ''' giving A, B, C, D.
        ''' </summary>
        Public Function ABGetSearchResultNode(ByVal pSearchArguments As SearchArguments) As Node
            If pSearchArguments Is Nothing Then Throw New ArgumentException("ABAddContactTreeViewSearchResult - argument ""pSearchArguments"" cannot be empty!", "pSearchArguments")
            If ContactTree Is Nothing OrElse ContactTree.Nodes.Count = 0 Then Throw New Exception("TreeView ""ContactTree"" is empty or hasn't root node")
            Dim rootSearch As Node = ContactTree.GetRootNodeForSearchResult()
            If rootSearch Is Nothing Then Throw New Exception("ABAddContactTreeViewSearchResult - cannot find the root node for search results")

            Dim l_Found As Boolean = False
            Dim l_CurrentNode As Node = New Node
            If rootSearch.Nodes IsNot Nothing AndAlso rootSearch.Nodes.Count > 0 Then
                For Each foundedNode As Node In rootSearch.Nodes
                    If foundedNode.Tag IsNot Nothing AndAlso TypeOf foundedNode.Tag Is SearchArguments AndAlso pSearchArguments.Equals(CType(foundedNode.Tag, SearchArguments)) Then
                        l_CurrentNode = foundedNode
                        ' The node is removed while the For Each is still running, so the Exit For
                        ' a few lines below is needed to stop enumerating the changed collection.
                        rootSearch.Nodes.Remove(l_CurrentNode)
                        l_Found = True
                        ' Only ColumnView is copied onto the stored arguments. Every other
                        ' property of the existing tag keeps its earlier value.
                        CType(foundedNode.Tag, SearchArguments).ColumnView = pSearchArguments.ColumnView
                        Exit For
                    End If
                Next
            End If
            If l_Found Then
                ' Inserting at index Count is an append, which places the reused search last.
                rootSearch.Nodes.Insert(rootSearch.Nodes.Count, l_CurrentNode)
            Else
                ' Only the Person, Company, GartaNia_User and Contact tables get an image. Any
                ' other TableId yields a node with no image.
                l_CurrentNode = New Node
                Select Case pSearchArguments.TableId
                    Case TableId.Person, TableId.Company, TableId.GartaNia_User
                        l_CurrentNode.Image = ABGetImageByContactTypeIdAndTableId(pSearchArguments.ContactTypeId, pSearchArguments.TableId, Fundamentals.Enums.ImageResolution.Small)
                    Case TableId.Contact
                        l_CurrentNode.Image = CType(Client.Images.GetBitmap(Fundamentals.Enums.Images.ContactSearch, Fundamentals.Enums.ImageResolution.Small), System.Drawing.Image)
                End Select
                ' The node text is the short summary of the arguments, built with a Nothing
                ' argument.
                Dim s As String = pSearchArguments.ToStringShortInfo(Nothing)
                l_CurrentNode.Text = s
                ' Hides the expand marker on the new search node. Its Tag carries the arguments,
                ' so later lookups in this file can match it by Equals.
                l_CurrentNode.ExpandVisibility = eNodeExpandVisibility.Hidden
                l_CurrentNode.Tag = pSearchArguments
                rootSearch.Nodes.Add(l_CurrentNode)
            End If
            ' Tooltips are enabled for both a reused node and a newly created one before the node
            ' is returned.
            ContactTree.EnableTooltip(l_CurrentNode)
            Return l_CurrentNode
        End Function

        ''' <summary>
        ''' After each Checked value is set, the four CheckedChanged handlers are called directly
        ''' with Nothing sender and args, in the order valid, address, primary person, email. Those
        ''' handlers must therefore cope with Nothing arguments, and calling them reloads the grid
        ''' even if no Checked value actually changed.
        ''' </summary>
        Public Sub SetRibbonButtonsByLetterMailingFilter(ByVal letterMailingFilter As LetterMailingList.FilterType)
            ' A button is checked when its flag is absent from the given filter (the masked
            ' value is 0). For example, a filter holding only WithoutAddress unchecks the address
            ' button and leaves the other three checked.
            ABFilterValidContactsButtonItem.Checked = (letterMailingFilter And LetterMailingList.FilterType.Valid) <= 0
            ABFilterContactsWithoutAddressButtonItem.Checked = (letterMailingFilter And LetterMailingList.FilterType.WithoutAddress) <= 0
            ABFilterContactsWithoutPrimaryPersonButtonItem.Checked = (letterMailingFilter And LetterMailingList.FilterType.WithoutPrimaryPerson) <= 0
            ABFilterContactsWithoutEmailButtonItem.Checked = (letterMailingFilter And LetterMailingList.FilterType.WithoutEmail) <= 0

            'reload the content of the grid by calling the proper check-changed method
            ABFilterValidContactsButtonItem_CheckedChanged(Nothing, Nothing)
            ABFilterContactsWithoutAddressButtonItem_CheckedChanged(Nothing, Nothing)
            ABFilterContactsWithoutPrimaryPersonButtonItem_CheckedChanged(Nothing, Nothing)
            ABFilterContactsWithoutEmailButtonItem_CheckedChanged(Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Gets the selected items through GetSelected(True). A missing explorer leaves the local
        ''' as Nothing, so the handler returns. Only the first selected item's ContactId goes into
        ''' the merge action, and any other selected items are not passed on.
        ''' </summary>
        Private Sub CompanyMergeButtonItem_Click(sender As Object, e As EventArgs) Handles CompanyMergeButtonItem.Click
            Dim lContactItemList As ContactItemList
            If ContactGroupExplorer IsNot Nothing Then
                lContactItemList = ContactGroupExplorer.GetSelected(True)
            End If
            If lContactItemList Is Nothing OrElse lContactItemList.Count = 0 Then
                Return
            End If
            Dim lResultAction As ActionBase = New ContactAction

            lResultAction.Job = Job.Contact_CompanyMerge
            lResultAction.Id = lContactItemList.Item(0).ContactId
            If lResultAction IsNot Nothing Then
                Dim lAction As GartaNia.Client.ActionModel.Action = New Client.ActionModel.Action(lResultAction)
                lAction.Execute()
            End If
        End Sub

        ''' <summary>
        ''' Picks one of two jobs. If no contact item is selected, or the explorer's tree has focus,
        ''' the person is attached to the contact type: the shortcut parent is AddressBookPerson
        ''' plus the tree node id, which stays 0 when there is no explorer. Otherwise the person is
        ''' attached to the selected contact, identified by its id and node type.
        ''' </summary>
        Private Sub AttachPersonButtonItem_Click(sender As Object, e As EventArgs) Handles AttachPersonButtonItem.Click
            Dim lContactItem As ContactItem = ABGetRandomSelectedContactItem()
            Dim lContactTypeTreeId As Integer
            If ContactGroupExplorer IsNot Nothing Then
                lContactTypeTreeId = ContactGroupExplorer.GetSelectedContactTypeTreeNodeId
            End If
            Dim lResultAction As ActionBase = New ContactAction
            With lResultAction
                If lContactItem Is Nothing OrElse ContactGroupExplorer.ContactTree.Focused Then
                    .Job = Job.Contact_AttachPerson
                    .ShortcutParentTableId = TableId.AddressBookPerson
                    .ShortcutParentContactId = lContactTypeTreeId
                Else
                    .Job = Job.Company_AttachPerson
                    .Id = lContactItem.ContactId
                    .Type = TableIdToNodeType(lContactItem.TableId)
                End If
                .Explorer = ContactGroupExplorer
            End With
            If lResultAction IsNot Nothing Then
                Dim lAction As GartaNia.Client.ActionModel.Action = New Client.ActionModel.Action(lResultAction)
                lAction.Execute()
            End If
        End Sub
#End Region

#Region "Menus in the Lotus Notes type AddressBook (ContactButtonItem)"
        ''' <summary>
        ''' Opens the SQL view list for persons. No id or explorer is set on the action, so the
        ''' result does not depend on the current selection.
        ''' </summary>
        Private Sub ABContactViewsButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABContactViewsButtonItem.Click
            Dim lContactActionModel As ActionBase = New ContactAction
            lContactActionModel.Job = Job.Person_ShowSQLViewList
            If lContactActionModel IsNot Nothing Then
                Dim lAction As Client.ActionModel.Action = New Client.ActionModel.Action(lContactActionModel)
                lAction.Execute()
            End If
        End Sub

#End Region

#Region "Menus in the Lotus Notes type AddressBook (CompanyButtonItem)"
        ''' <summary>
        ''' Does the same as the contact views handler, but for the company SQL view list.
        ''' </summary>
        Private Sub ABCompanyViewsButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABCompanyViewsButtonItem.Click
            Dim lContactActionModel As ActionBase = New ContactAction
            lContactActionModel.Job = Job.Company_ShowSQLViewList
            If lContactActionModel IsNot Nothing Then
                Dim lAction As Client.ActionModel.Action = New Client.ActionModel.Action(lContactActionModel)
                lAction.Execute()
            End If
        End Sub

#End Region

        ''' <summary>
        ''' The button's Checked state is read back from the explorer flag after the flip, not
        ''' toggled on its own, so the button and the flag cannot drift apart. Loaded related items
        ''' are reset before the flag changes.
        ''' </summary>
        Private Sub ABShowRelatedProjectsButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABShowRelatedProjectsButtonItem.Click
            ContactGroupExplorer.ResetLoadedRelatedItemsForContactId()
            ContactGroupExplorer.RequestShowRelatedProjects = Not ContactGroupExplorer.RequestShowRelatedProjects
            ABShowRelatedProjectsButtonItem.Checked = ContactGroupExplorer.RequestShowRelatedProjects
        End Sub

        ''' <summary>
        ''' Works like the related-projects toggle, but first calls CloseFeatureAd. The projects and
        ''' documents flags are independent, so both can be on at once.
        ''' </summary>
        Private Sub ABShowRelatedDocumentButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABShowRelatedDocumentsButtonItem.Click
            CloseFeatureAd()
            ContactGroupExplorer.ResetLoadedRelatedItemsForContactId()
            ContactGroupExplorer.RequestShowRelatedDocuments = Not ContactGroupExplorer.RequestShowRelatedDocuments
            ABShowRelatedDocumentsButtonItem.Checked = ContactGroupExplorer.RequestShowRelatedDocuments
        End Sub

        ''' <summary>
        ''' Starts the dialog for moving the object to a different parent.
        ''' </summary>
        Private Sub ABMoveButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ABMoveButtonItem.Click
            ' Does nothing when no contact item is selected. The item's shortcut parent table and
            ' id are passed on with it, while ParentType is always set to Company whatever the
            ' item's own table is.
            Dim ActiveObject As ContactItem = ABGetRandomSelectedContactItem()
            If ActiveObject Is Nothing Then Return
            Dim lActionBase As ActionBase = New ContactAction()
            lActionBase.Id = ActiveObject.ContactId
            lActionBase.Name = ActiveObject.DisplayName
            lActionBase.ShortcutParentTableId = ActiveObject.ShortcutParentTableId
            lActionBase.ShortcutParentContactId = ActiveObject.ShortcutParentContactId
            lActionBase.Type = TableIdToNodeType(ActiveObject.TableId)
            lActionBase.Tree = ContactTree
            lActionBase.Explorer = ContactGroupExplorer
            lActionBase.ParentType = Fundamentals.Enums.NodeType.Company
            lActionBase.Job = Job.Contact_Move
            If lActionBase IsNot Nothing Then
                Dim lAction As GartaNia.Client.ActionModel.Action = New Client.ActionModel.Action(lActionBase)
                lAction.Execute()
            End If
        End Sub
        ''' <summary>
        ''' Needs a selected tree node whose Tag is a NodeBase, because CType throws otherwise. Here
        ''' the parent node's id goes into Id and ParentId is 0. The person-create handler below
        ''' does the opposite, putting the parent id in ParentId and 0 in Id.
        ''' </summary>
        Private Sub ABCreateCompanyButtonItem_Click(ABContactCreateCompanyButtonItem As Object, ByVal e As System.EventArgs) Handles ABCreateCompanyButtonItem.Click
            Dim lParentNode As NodeBase = CType(ContactTree.SelectedNode.Tag, NodeBase) 'get the parent node for the current object 
            Dim lActionBase As ActionBase = New ContactAction()
            lActionBase.Tree = ContactTree
            lActionBase.Explorer = ContactGroupExplorer
            lActionBase.OpenerType = GartaNia.Client.ActionModel.Action.OpenerType.Tree

            lActionBase.Id = lParentNode.Id

            lActionBase.Type = GartaNia.Fundamentals.Enums.NodeType.Company
            lActionBase.Name = String.Empty
            lActionBase.ParentId = 0
            lActionBase.ParentType = lParentNode.NodeType
            lActionBase.Job = Job.Company_Create
            Dim lAction As GartaNia.Client.ActionModel.Action = New Client.ActionModel.Action(lActionBase)
            lAction.Execute()
        End Sub

        ''' <summary>
        ''' Passes the selected node's id to the dialog as ContactTypeId only when the tag is a
        ''' NodeBase. TryCast means any other tag is tolerated here, and the dialog opens without a
        ''' type. The dialog is disposed on every path that reaches the end, whether it was
        ''' confirmed or cancelled.
        ''' </summary>
        Private Sub ABCreateCompanyFromCVRButtonItem_Click(sender As System.Object, e As System.EventArgs) Handles ABCreateCompanyFromCVRButtonItem.Click
            Dim CVRCompanyDialogForm As New GartaNia.Client.UserInterface.Contact.CVRCompanyPickerDialog
            If ContactTree.SelectedNode IsNot Nothing Then
                Dim lParentNode As NodeBase = TryCast(ContactTree.SelectedNode.Tag, NodeBase) 'get the parent node for the current object 
                If lParentNode IsNot Nothing Then
                    CVRCompanyDialogForm.ContactTypeId = lParentNode.Id
                End If
            End If
            If CVRCompanyDialogForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'if a single letter is selected then sync to the first letter of the created company
                If Not ContactGroupExplorer.CurrentChar?.Equals("Show&All&Contacts") Then
                    ContactGroupExplorer.CurrentChar = CVRCompanyDialogForm.SavedCompany.FirstLetter
                End If
                ABRefreshButtonItem_Click(Nothing, Nothing)
                ' Selects the new company only when the refresh left no row selected and the grid
                ' is not empty. A selection that already exists is kept.
                If ContactGroupExplorer.ItemsGridView.SelectedRows.Count = 0 And ContactGroupExplorer.ItemsGridView.Rows.Count > 0 Then
                    ' Matches binding-source items by ContactId against the dialog's CompanyId and
                    ' selects the grid row with the same index, relying on the rows following
                    ' binding-source order.
                    For i As Integer = 0 To ContactGroupExplorer.ContactItemListBindingSource.Count - 1
                        If TypeOf ContactGroupExplorer.ContactItemListBindingSource(i) Is ContactItem AndAlso CType(ContactGroupExplorer.ContactItemListBindingSource(i), ContactItem).ContactId = CVRCompanyDialogForm.CompanyId Then
                            ContactGroupExplorer.ItemsGridView.Rows(i).Selected = True
                        End If
                    Next
                    ContactGroupExplorer.ItemsGridView.Refresh()
                End If
            End If
            CVRCompanyDialogForm.Dispose()

        End Sub
        ''' <summary>
        ''' Needs a selected tree node with a NodeBase tag, because the CType throws otherwise. The
        ''' new person gets Id 0, and the selected node becomes its parent through ParentId and
        ''' ParentType.
        ''' </summary>
        Private Sub ABCreatePersonButtonItem_Click(ABContactCreatePersonButtonItem As Object, ByVal e As System.EventArgs) Handles ABCreatePersonButtonItem.Click
            Dim lParentNode As NodeBase = CType(ContactTree.SelectedNode.Tag, NodeBase) 'get the parent node for the current object 
            Dim lActionBase As ActionBase = New ContactAction()
            lActionBase.Tree = ContactTree
            lActionBase.Explorer = ContactGroupExplorer
            lActionBase.OpenerType = GartaNia.Client.ActionModel.Action.OpenerType.Tree

            lActionBase.Id = 0
            lActionBase.Type = GartaNia.Fundamentals.Enums.NodeType.Person
            lActionBase.Name = String.Empty
            lActionBase.ParentId = lParentNode.Id
            lActionBase.ParentType = lParentNode.NodeType
            lActionBase.Job = Job.Person_Create
            Dim lAction As GartaNia.Client.ActionModel.Action = New Client.ActionModel.Action(lActionBase)
            lAction.Execute()
        End Sub


#End Region
    End Class
End Namespace

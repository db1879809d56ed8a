' Works out what the user has selected in the explorer form, whichever of its views is showing.
' Those views include the main organisation grid, the attached-documents tree, media, daily mail,
' search results, favourites, mail lists, start-page recent lists, templates and the contact
' group's related projects. Each lookup method probes these views in a fixed priority order and
' answers from the first one that qualifies, so when two views are visible the earlier check wins.
' GetSelectedNodes and GetSelectedNode return NodeBase objects, GetSelectedOUItems returns OUItem
' objects, and several branches fall back to the form's own OUItem member instead of reading a
' grid. SetSelection works the other way, pushing a stored selection back onto the main grid's
' rows.
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Common
Imports GartaNia.Client.GartaniaSharedObjects
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.MostRecentlyUsedFilesAndFolders
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.UserInterface.FileSystem
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.Dialogs.Utils
Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.Mail
Imports GartaNia.Client.UserInterface.Contact
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Rendering

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer

    Inherits FormBase
    Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

    ''' <summary>
    ''' Restores a remembered selection on the main grid. For every grid row it reads the OUItem
    ''' bound at the same index in OUItemListBindingSource and marks the row selected when an entry
    ''' in SelectedRowsCollection matches it. Rows that match nothing are left untouched, so this
    ''' only adds to the current selection. The grid rows and the binding source must be in the same
    ''' order for the index lookup to find the right item.
    ''' </summary>
    Private Sub SetSelection()
        If OUTreeExplorer IsNot Nothing Then

            For Each selectedRow As DataGridViewRow In OUTreeExplorer.OUTreeExplorerDataGridView.Rows

                Dim selectedRowClass As New SelectedRow

                ' Id and Type together form the match key, so two items with equal Id but
                ' different Type stay distinct.
                selectedRowClass.Id = CType(OUTreeExplorer.OUItemListBindingSource(selectedRow.Index), OUItem).Id
                selectedRowClass.Type = CType(OUTreeExplorer.OUItemListBindingSource(selectedRow.Index), OUItem).Type

                For Each selectedRowFromSelection In SelectedRowsCollection
                    If selectedRowFromSelection.Id = selectedRowClass.Id AndAlso selectedRowFromSelection.Type = selectedRowClass.Type Then
                        selectedRow.Selected = True
                        ' Stops at the first match, so duplicate entries in SelectedRowsCollection
                        ' change nothing.
                        Exit For
                    End If
                Next


            Next
        End If
    End Sub

#Region " GetSelectedHierarchyItems "
    ''' <summary>
    ''' This function gets the selected node based on the opened explorer
    ''' or visible container 
    ''' </summary>
    Public Function SelectedItemToNode() As NodeBase

        ' When OUItem is Nothing the function returns Nothing, the default for an unassigned
        ' function result, and callers such as the final fallback in GetSelectedNodes pass that
        ' on.
        If OUItem IsNot Nothing Then
            SelectedItemToNode = OUItem.ToNodeBase
        End If

    End Function

    ''' <summary>
    ''' This function gets the selected nodes based on the opened explorer
    ''' </summary>
    Public Function GetSelectedNodes(
                            ByVal explorer As ExplorerBase) As List(Of NodeBase)
        Dim returnValue As System.Collections.Generic.List(Of Fundamentals.Model.Nodes.NodeBase)
        Dim getAllSelectedItems As Boolean

        ' Nothing means the caller wants whatever is selected in the first qualifying view. A
        ' concrete explorer limits each explorer-specific branch to that one instance, compared by
        ' reference.
        getAllSelectedItems = explorer Is Nothing

        'Attached Document Explorer in DocumentMultipleBaseHost (Attached Documents Tree)
        If MyApplication.DocumentMultipleBaseHostWithoutCreateNew IsNot Nothing AndAlso
            MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible Then

            Dim attachedDocumentExplorer As OUTreeExplorer
            ' The attached-documents host is checked first. While it is visible, its explorer's
            ' selection takes priority over the main grid, even when explorer is Nothing.
            attachedDocumentExplorer = MyApplication.DocumentMultipleBaseHostWithoutCreateNew.FindDocumentExplorerOfSelectedPropertyHandler()
            If attachedDocumentExplorer IsNot Nothing Then
                'if explorer is nothing or we request the selected item for the given explorer without an explorer specified
                If getAllSelectedItems OrElse (Not getAllSelectedItems AndAlso attachedDocumentExplorer Is explorer) Then
                    returnValue = attachedDocumentExplorer.SelectedItemsToNodes
                    Return returnValue
                End If
            End If
        End If

        'MainExplorer if no part is visible
        If OUTreeExplorer IsNot Nothing AndAlso
           OUTreeExplorer.Visible Then
            'if explorer is nothing or we request the selected item for the given explorer without an explorer specified
            If getAllSelectedItems OrElse (Not getAllSelectedItems AndAlso OUTreeExplorer Is explorer) Then
                returnValue = OUTreeExplorer.SelectedItemsToNodes
                Return returnValue
            End If

        End If

        'Media Explorer
        If Me.IsMediaExplorerSelected Then
            'if explorer is nothing or we request the selected item for the given explorer without an explorer specified
            If getAllSelectedItems OrElse (Not getAllSelectedItems AndAlso MediaExplorer Is explorer) Then
                ' Media selection is copied item by item so that each OUItem is turned into its
                ' NodeBase form.
                Dim temp As New List(Of NodeBase)
                For Each ittem As OUItem In Me.MediaExplorer.SelectedItems
                    temp.Add(ittem.ToNodeBase)
                Next

                returnValue = temp

                Return returnValue
            End If
        End If


        'Hierarchy Item Explorer 
        If TypeOf explorer Is OUTreeExplorer Then

            ' Reached only when a specific OUTreeExplorer was passed and none of the earlier
            ' branches matched it. Explorers opened from the agenda tab hold hierarchy items,
            ' which are converted first to OUItem and then to nodes.
            Dim currentexplorer = TryCast(explorer, OUTreeExplorer)
            If currentexplorer IsNot Nothing AndAlso currentexplorer.IsOpenedFromAgendaTab Then
                Dim selection = CType(currentexplorer, OUTreeExplorer).GetSelectedHierarchyItems()

                If selection IsNot Nothing AndAlso selection.Count > 0 Then
                    Dim tempList As New List(Of OUItem)
                    For Each item In selection
                        If item IsNot Nothing Then
                            Dim tempItem = OUItem.ConvertItemToOUItem(item, Nothing, Nothing, Nothing)
                            If tempItem IsNot Nothing Then
                                tempList.Add(tempItem)
                            End If
                        End If
                    Next
                    If tempList.Count > 0 Then
                        Dim collectionOfSelectedNodes As New System.Collections.Generic.List(Of NodeBase)
                        For Each item In tempList
                            If item IsNot Nothing Then
                                Dim node As NodeBase = Nothing
                                ' Documents use GetDocumentNode instead of the generic ToNodeBase.
                                ' Items that convert to Nothing at either step are dropped, so the
                                ' list can be shorter than the selection.
                                If item.Type = NodeType.DOCUMENT Then
                                    node = item.GetDocumentNode()
                                Else
                                    node = item.ToNodeBase()
                                End If
                                If node IsNot Nothing Then
                                    collectionOfSelectedNodes.Add(node)
                                End If
                            End If
                        Next
                        returnValue = collectionOfSelectedNodes
                        Return returnValue
                    End If
                End If

                ' An agenda explorer with nothing convertible returns Nothing, not an empty list,
                ' and skips all later sources.
                returnValue = Nothing
                Return returnValue
            End If

        End If


        'Favourite list 
        If FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible AndAlso FavouriteTabsHolder.SelectedTab IsNot Nothing Then
            ' The favourites holder ignores the explorer argument: once it is visible with a
            ' selected tab, it answers for any caller that got this far.
            returnValue = FavouriteTabsHolder.NodeBaseSelection
            Return returnValue
        End If

        'MailListExplorer Node Selection
        If SelectedMainRibbonTab = RibbonTabEnumItem.MailListTabItem AndAlso
            MailListDocumentExplorer IsNot Nothing AndAlso
            MailListDocumentExplorer.Visible Then
            'if explorer is nothing or we request the selected item for the given explorer without an explorer specified
            If getAllSelectedItems OrElse (Not getAllSelectedItems AndAlso MailListDocumentExplorer Is explorer) Then
                returnValue = MailListDocumentExplorer.SelectedItemsToNodes
                Return returnValue
            End If
        End If

        'Organization explorer
        If ContactGroupExplorer IsNot Nothing AndAlso
            ContactGroupExplorer.RelatedProjectsTreeExplorer IsNot Nothing AndAlso
            ContactGroupExplorer.RelatedProjectsTreeExplorer.Visible Then
            'if explorer is nothing or we request the selected item for the given explorer without an explorer specified
            If getAllSelectedItems OrElse (Not getAllSelectedItems AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer Is explorer) Then
                returnValue = ContactGroupExplorer.RelatedProjectsTreeExplorer.SelectedItemsToNodes
                Return returnValue
            End If
        End If


        ' Search Results
        If _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.Visible Then
            'if explorer is nothing or we request the selected item for the given explorer without an explorer specified
            If getAllSelectedItems OrElse (Not getAllSelectedItems AndAlso _ListSearchResults Is explorer) Then
                ' When the search grid reports no selected items, this falls back to the single
                ' form-level node, which can give a list holding one Nothing.
                If _ListSearchResults.SelectedItems IsNot Nothing Then
                    Dim returnCollection As New List(Of NodeBase)()
                    For Each node As NodeBase In _ListSearchResults.SelectedItemsToNodes()
                        returnCollection.Add(node)
                    Next
                    returnValue = returnCollection
                Else
                    Dim tempNode As NodeBase = SelectedItemToNode()
                    returnValue = New List(Of NodeBase)() From {tempNode}
                End If

                Return returnValue
            End If

            ' Visible search results that belong to a different explorer end the lookup with
            ' Nothing instead of reaching the final fallback.
            returnValue = Nothing
            Return returnValue
        End If

        ' Fallback for every other case: a one-element list built from SelectedItemToNode.
        ' Example: explorer is Nothing, no listed view is visible and OUItem is Nothing, so the
        ' caller gets a list whose only element is Nothing rather than an empty list.
        returnValue = New List(Of NodeBase)() From {SelectedItemToNode()}
        Return returnValue

    End Function
#End Region


    ''' <summary>
    ''' Returns the single node under the user's focus. The ElseIf chain picks exactly one source,
    ''' the first whose outer condition holds. If that source then has no selection, the function
    ''' returns Nothing without trying later sources. Example: the recent-files list is active with
    ''' zero selected rows, so the result is Nothing even if the tree also has a focused, selected
    ''' node.
    ''' </summary>
    Public Function GetSelectedNode() As NodeBase

        'Start page MRU
        'Tried to find as fast as possible the selected node.
        'This is the ideal order when we need to do it
        'Recent files/folders is priority
        If StartUpPage IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedFile.IsActive Then
            If StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                Return StartUpPage.MostRecentlyUsedFile.GetSelectedOUItem.ToNodeBase
            End If
        ElseIf StartUpPage IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedDocument.IsActive Then
            If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                Return StartUpPage.MostRecentlyUsedDocument.GetSelectedOUItem.ToNodeBase
            End If

            'GartaNia explorer
        ElseIf OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.GridIsFocused Then
            If OUTreeExplorer.SelectedItem IsNot Nothing Then
                Return OUTreeExplorer.SelectedItem.ToNodeBase
            End If

        ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused Then
            If _ListSearchResults.SelectedItem IsNot Nothing Then
                Return _ListSearchResults.SelectedItem.ToNodeBase
            End If


        ElseIf OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
            ' The cast expects the Tag of a tree node to hold a NodeBase.
            Return CType(OUTree.SelectedNode.Tag, NodeBase)

        ElseIf ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible Then
            ' Only a focus on the left list yields a node, taken from the related projects
            ' explorer; any other focus returns Nothing.
            If ContactGroupExplorer.CurrentTypeOfFocus = ExplorerSelectionInfo.TypeOfFocus.LeftList Then
                If ContactGroupExplorer.RelatedProjectsTreeExplorer IsNot Nothing Then
                    If ContactGroupExplorer.RelatedProjectsTreeExplorer.SelectedItem IsNot Nothing Then
                        Return ContactGroupExplorer.RelatedProjectsTreeExplorer.SelectedItem.ToNodeBase
                    End If
                End If
            Else
                Return Nothing
            End If

        End If

    End Function

    ''' <summary>
    ''' Same goal as GetSelectedNode but with a different order. The explorer-selection flags come
    ''' first, and each of them returns the form-level OUItem instead of reading the focused grid.
    ''' The tree is checked before the start-page lists. As in GetSelectedNode, the first matching
    ''' branch decides, and a branch with no selection yields Nothing.
    ''' </summary>
    Public Function GetSelectedNodeForDebug() As NodeBase

        If IsOUExplorerSelected() AndAlso OUItem IsNot Nothing Then
            Return OUItem.ToNodeBase
        ElseIf IsDailyMailExplorerSelected() AndAlso OUItem IsNot Nothing Then
            Return OUItem.ToNodeBase
        ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
            Return OUItem.ToNodeBase
        ElseIf Me.IsMediaExplorerSelected AndAlso OUItem IsNot Nothing Then
            Return OUItem.ToNodeBase
        ElseIf OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
            Return CType(OUTree.SelectedNode.Tag, NodeBase)

            'Start page MRU
            'Tried to find as fast as possible the selected node.
            'This is the ideal order when we need to do it
            'Recent files/folders is priority
        ElseIf StartUpPage IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedFile.IsActive Then
            If StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                Return StartUpPage.MostRecentlyUsedFile.GetSelectedOUItem.ToNodeBase
            End If
        ElseIf StartUpPage IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso
            StartUpPage.MostRecentlyUsedDocument.IsActive Then
            If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                Return StartUpPage.MostRecentlyUsedDocument.GetSelectedOUItem.ToNodeBase
            End If

        ElseIf _ListSearchResults IsNot Nothing AndAlso
               _ListSearchResults.GridIsFocused _
               And OUItem IsNot Nothing Then
            ' For focused search results this returns the form-level OUItem, not the grid's own
            ' SelectedItem as GetSelectedNode does.
            Return OUItem.ToNodeBase
        End If

    End Function


    ''' <summary>
    ''' Collects OUItem objects from the first qualifying source in the ElseIf chain below. The
    ''' priority differs from GetSelectedNodes: media comes first here, and the attached-documents
    ''' host is consulted only inside the main-explorer branch. The result is always a list, empty
    ''' when no branch matches or the chosen view has nothing selected.
    ''' </summary>
    Public Function GetSelectedOUItems() As List(Of OUItem)

        Dim returnValue As New List(Of OUItem)

#Region " Media explorer "
        If Me.MediaExplorer IsNot Nothing AndAlso Me.MediaExplorer.Visible Then
            For Each hi As OrganizationItem In Me.MediaExplorer.SelectedHierarchyItems
                ' Each media hierarchy item is converted with no extra context arguments; the loop
                ' variable's OrganizationItem type casts each item to that type.
                returnValue.Add(OUItem.ConvertHierarchyItemToOUItem(hi, Nothing, Nothing, Nothing))
            Next
#End Region

#Region " ORG explorer "
        ElseIf OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible Then
            'is it from the attach window
            If MyApplication.DocumentMultipleBaseHost IsNot Nothing AndAlso
                MyApplication.DocumentMultipleBaseHost.Visible Then
                ' While the attach window is visible, items come from CurrentExplorer when it is
                ' an OUTreeExplorer, otherwise from the favourites selection, and never from the
                ' main grid.
                If CurrentExplorer IsNot Nothing AndAlso TypeOf CurrentExplorer Is OUTreeExplorer Then
                    Dim selectedItems = CType(CurrentExplorer, OUTreeExplorer).SelectedItems()

                    If selectedItems IsNot Nothing AndAlso selectedItems.Count > 0 Then
                        returnValue.AddRange(selectedItems)
                    End If
                Else
                    Dim selectedItems = FavouriteTabsHolder.OUItemSelection
                    If selectedItems IsNot Nothing AndAlso selectedItems.Count > 0 Then
                        returnValue.AddRange(selectedItems)
                    End If
                End If
            Else
                ' Grid rows are mapped to items through the index list from GetSortedRowIndexList,
                ' so the result follows that list's order rather than the order of the
                ' SelectedRows collection.
                For Each rowIndex In ExplorerBase.GetSortedRowIndexList(Me.OUTreeExplorer.OUTreeExplorerDataGridView.SelectedRows)
                    returnValue.Add(Me.OUTreeExplorer.GetOuItemByRowIndex(rowIndex))
                Next
            End If

#End Region

#Region " DailyMail Explorer "
        ElseIf DailyMailExplorer IsNot Nothing AndAlso DailyMailExplorer.Visible Then
            For Each rowIndex In ExplorerBase.GetSortedRowIndexList(Me.DailyMailExplorer.MainGrid.SelectedRows)
                ' Daily mail rows are read straight from the binding source by row index, which
                ' needs the grid and the binding source to share the same order.
                Dim item = CType(Me.DailyMailExplorer.OUItemListBindingSource(rowIndex), OUItem)
                returnValue.Add(item)
            Next
#End Region

#Region " This part is for Agenda Outlook "
        ElseIf Me.StartUpPage IsNot Nothing AndAlso
                Me.StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso
                Me.StartUpPage.MostRecentlyUsedDocument.IsActive Then
            ' The start-page lists add the form-level OUItem once, however many rows are selected,
            ' and add nothing when no row is selected. Here the recent-documents list is checked
            ' before recent files, the reverse of GetSelectedNode.
            If Me.StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                returnValue.Add(OUItem)
            End If
        ElseIf Me.StartUpPage IsNot Nothing AndAlso
            Me.StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso
            Me.StartUpPage.MostRecentlyUsedFile.IsActive Then
            If Me.StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                returnValue.Add(OUItem)
            End If
#End Region

#Region " search"
        ElseIf _ListSearchResults IsNot Nothing AndAlso
                _ListSearchResults.GridIsFocused AndAlso
                OUItem IsNot Nothing Then
            ' OUItem only gates this branch; the items themselves come from the search grid's
            ' selected rows.
            Dim rowIndexes As List(Of Integer) = ExplorerBase.GetSortedRowIndexList(Me._ListSearchResults.OUTreeExplorerDataGridView.SelectedRows)
            For Each rowIndex As Integer In rowIndexes
                Dim item = Me._ListSearchResults.GetOuItemByRowIndex(rowIndex)
                returnValue.Add(item)
            Next

#End Region

#Region " Hierarchy item explorer "
        ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
            ' The hierarchy item explorer contributes just the single form-level OUItem.
            returnValue.Add(OUItem)
#End Region

#Region " Template Explorer"
        ElseIf MyApplication.ExplorerManager.TemplateExplorer IsNot Nothing AndAlso
                MyApplication.ExplorerManager.TemplateExplorer.TemplateTreeExplorer IsNot Nothing AndAlso
                MyApplication.ExplorerManager.TemplateExplorer.TemplateTreeExplorer.Visible Then
            ' Template rows are read from the template explorer's binding source, which is reached
            ' through the application's explorer manager rather than through a member of this
            ' form.
            For Each rowIndex In ExplorerBase.GetSortedRowIndexList(MyApplication.ExplorerManager.TemplateExplorer.TemplateTreeExplorer.OUTreeExplorerDataGridView.SelectedRows)
                Dim item = CType(MyApplication.ExplorerManager.TemplateExplorer.TemplateTreeExplorer.OUItemListBindingSource(rowIndex), OUItem)
                returnValue.Add(item)
            Next
#End Region

#Region " Favourite tab"
        ElseIf FavouriteTabsHolder IsNot Nothing AndAlso FavouriteTabsHolder.Visible Then
            'is it from the attach window
            If MyApplication.DocumentMultipleBaseHost IsNot Nothing AndAlso MyApplication.DocumentMultipleBaseHost.Visible AndAlso CurrentExplorer IsNot Nothing AndAlso TypeOf CurrentExplorer Is OUTreeExplorer Then
                ' Same attach-window rule as in the main-explorer branch, but here all four
                ' conditions sit in one If, so a hidden host falls through to the favourites
                ' selection.
                Dim selectedItems = CType(CurrentExplorer, OUTreeExplorer).SelectedItems()

                If selectedItems IsNot Nothing AndAlso selectedItems.Count > 0 Then
                    returnValue.AddRange(selectedItems)
                End If
            Else
                Dim selectedItems = FavouriteTabsHolder.OUItemSelection

                If selectedItems IsNot Nothing AndAlso selectedItems.Count > 0 Then
                    returnValue.AddRange(selectedItems)
                End If
            End If
#End Region

#Region " Mail List Document Explorer"
        ElseIf SelectedMainRibbonTab = RibbonTabEnumItem.MailListTabItem AndAlso MailListDocumentExplorer IsNot Nothing AndAlso MailListDocumentExplorer.Visible Then

            ' Mail-list rows count only while the mail-list ribbon tab is selected, matching the
            ' check in GetSelectedNodes.
            For Each rowIndex In ExplorerBase.GetSortedRowIndexList(Me.MailListDocumentExplorer.OUTreeExplorerDataGridView.SelectedRows)
                returnValue.Add(Me.MailListDocumentExplorer.GetOuItemByRowIndex(rowIndex))
            Next

#End Region

#Region "Organization"
        ElseIf ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer IsNot Nothing AndAlso ContactGroupExplorer.RelatedProjectsTreeExplorer.Visible Then
            ' Related project rows are resolved one at a time through GetOuItemByRowIndex, in the
            ' order of the index list.
            For Each rowIndex In ExplorerBase.GetSortedRowIndexList(ContactGroupExplorer.RelatedProjectsTreeExplorer.OUTreeExplorerDataGridView.SelectedRows)
                Dim item = Me.ContactGroupExplorer.RelatedProjectsTreeExplorer.GetOuItemByRowIndex(rowIndex)
                returnValue.Add(item)
            Next
#End Region

        End If


        Return returnValue
    End Function

    ''' <summary>
    ''' This copies the same items, in the same order, into a GartaNiaObjectList for callers that
    ''' need that type.
    ''' </summary>
    Public Function GetSelectedOUItems_GartaNiaList() As GartaNiaObjectList(Of OUItem)
        Dim returnValue As GartaNiaObjectList(Of OUItem) = New GartaNiaObjectList(Of OUItem)
        ' Calls GetSelectedOUItems once, so the same single source decides the contents. An empty
        ' selection gives an empty list, never Nothing.
        For Each item In Me.GetSelectedOUItems()
            returnValue.Add(item)
        Next
        Return returnValue
    End Function


End Class
End Namespace

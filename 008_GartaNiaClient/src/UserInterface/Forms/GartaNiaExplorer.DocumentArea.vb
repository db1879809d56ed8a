' This part of the explorer form links buttons to hot-key actions and decides whether a restored
' document belongs to the explorer on screen. It also opens a context menu from the keyboard for
' whichever tree or grid is active, and manages what DocumentAreaTableLayoutPanel holds. Every
' explorer and search is added to row 3, spanning both columns, so they all share one cell.
' GetExplorerFromDocumentArea then picks the visible one, HideExplorerInDocumentArea hides the
' others, and RemovePathSelectorAndViewBar takes out the rows above so a search can fill the area.
' The state these methods share is the panel's Controls collection, whose order decides which
' control gets a shared cell.
Imports CommonEnums
Imports GartaNia.Client.ActionModel.MixedObjectsAction
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Entities
Imports GartaNia.Fundamentals.Entities.Common
Imports GartaNia.Fundamentals.Entities.Document
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.Log

Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

        ''' <summary>
        ''' Each button is registered on its own, so one action can be bound to several buttons. For
        ''' example, ViewItemProperties goes to the properties, address-book, journal, task and
        ''' agenda buttons. The media buttons reuse the same actions as their ribbon counterparts.
        ''' </summary>
        Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
            HotKeysManager.SetShortCut(Media_ShowButton, HotKey.HotKeyAction.OpenCloseViewBar)
            HotKeysManager.SetShortCut(PropertiesButtonItem, HotKey.HotKeyAction.ViewItemProperties)
            HotKeysManager.SetShortCut(Media_PropertiesButton, HotKey.HotKeyAction.ViewItemProperties)
            HotKeysManager.SetShortCut(ViewLogButtonItem, HotKey.HotKeyAction.ViewLog)
            HotKeysManager.SetShortCut(PrintButtonItem, HotKey.HotKeyAction.SendToPrinter)
            HotKeysManager.SetShortCut(Media_ShareToPrinterButton, HotKey.HotKeyAction.SendToPrinter)
            HotKeysManager.SetShortCut(QuickSearchButtonItem, HotKey.HotKeyAction.QuickSearch)
            HotKeysManager.SetShortCut(ABPropertiesButtonItem, HotKey.HotKeyAction.ViewItemProperties)
            HotKeysManager.SetShortCut(JournalEditButtonItem, HotKey.HotKeyAction.ViewItemProperties)
            HotKeysManager.SetShortCut(TaskEditButtonItem, HotKey.HotKeyAction.ViewItemProperties)
            HotKeysManager.SetShortCut(SendDocumentToClipboardButtonItem, HotKey.HotKeyAction.CopyDocumentToClipBoard)
            HotKeysManager.SetShortCut(SaveToFileButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToPC)
            HotKeysManager.SetShortCut(Media_ShareShortcutToPcButton, HotKey.HotKeyAction.ComposeWordDocumentToPC)
            HotKeysManager.SetShortCut(SendByEmailButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToEmail)
            HotKeysManager.SetShortCut(Media_ShareShortcutToEmailButton, HotKey.HotKeyAction.ComposeWordDocumentToEmail)
            HotKeysManager.SetShortCut(CopyToClipBoardButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToClipBoard)
            HotKeysManager.SetShortCut(Media_ShareShortcutToClipboardButton, HotKey.HotKeyAction.ComposeWordDocumentToClipBoard)
            HotKeysManager.SetShortCut(SaveToURLButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToURL)
            HotKeysManager.SetShortCut(Media_ShareUrlToClipboardButton, HotKey.HotKeyAction.ComposeWordDocumentToURL)
            HotKeysManager.SetShortCut(TaskSendToFileButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToPC)
            HotKeysManager.SetShortCut(TaskSendToEmailButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToEmail)
            HotKeysManager.SetShortCut(TaskSendToClipBoardButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToClipBoard)
            HotKeysManager.SetShortCut(TaskSendToURLButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToURL)
            HotKeysManager.SetShortCut(SendDocumentToFileButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToFile)
            HotKeysManager.SetShortCut(Media_ShareToPcButton, HotKey.HotKeyAction.ComposeWordDocumentToFile)
            HotKeysManager.SetShortCut(SendDocumentToEmailButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToEmailAttachment)
            HotKeysManager.SetShortCut(Media_ShareToEmailButton, HotKey.HotKeyAction.ComposeWordDocumentToEmailAttachment)
            HotKeysManager.SetShortCut(SendDocumentUsingTemplateButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToEMailFromTemplate)
            HotKeysManager.SetShortCut(Media_ShareToEmailTemplateButton, HotKey.HotKeyAction.ComposeWordDocumentToEMailFromTemplate)
            HotKeysManager.SetShortCut(SendDocumentToContactButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToContactProperty)
            HotKeysManager.SetShortCut(Media_ShareToContactButton, HotKey.HotKeyAction.ComposeWordDocumentToContactProperty)
            HotKeysManager.SetShortCut(SendDocumentToPDFFileButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToPDFToPC)
            HotKeysManager.SetShortCut(SendDocumentToPDFEmailButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToPDFEmailAttachment)
            HotKeysManager.SetShortCut(SendDocumentToPDFClipboardButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToPDFClipboard)
            HotKeysManager.SetShortCut(SendDocumentToPDFContactButtonItem, HotKey.HotKeyAction.ComposeWordDocumentToPDFContactProperty)
            HotKeysManager.SetShortCut(DocumentFromTemplateButton, HotKey.HotKeyAction.CreateDocumentFromTemplate)
            HotKeysManager.SetShortCut(UploadDocumentButton, HotKey.HotKeyAction.UploadDocument)
            HotKeysManager.SetShortCut(CreateLetterMergeDocumentButton, HotKey.HotKeyAction.CreateDocumentAndFillWithMergeData)
            HotKeysManager.SetShortCut(DocumentShortCutButton, HotKey.HotKeyAction.CreateDocumentShortcut)
            HotKeysManager.SetShortCut(LinkedDocumentButtonItem, HotKey.HotKeyAction.LinkedDocument)
            HotKeysManager.SetShortCut(DocumentRegistrationButtonItem, HotKey.HotKeyAction.CreateDocumentRegistration)
            HotKeysManager.SetShortCut(FolderFileButtonItem, HotKey.HotKeyAction.FileFolder)
            HotKeysManager.SetShortCut(FileCreateButtonItem, HotKey.HotKeyAction.File)
            HotKeysManager.SetShortCut(FileShortCutCreateButton, HotKey.HotKeyAction.CreateFileShortcut)
            HotKeysManager.SetShortCut(NewFormFolderButtonItem, HotKey.HotKeyAction.CreateNewForm)
            HotKeysManager.SetShortCut(NewEmailFolderButtonItem, HotKey.HotKeyAction.SharePoint_CreateEmailFolders)
            HotKeysManager.SetShortCut(UploadEmailButton, HotKey.HotKeyAction.SharePoint_UploadEmail)
            HotKeysManager.SetShortCut(NewAgendaFolderButtonItem, HotKey.HotKeyAction.CreateAgendaFolder)
            HotKeysManager.SetShortCut(CreateAgendaItemButton, HotKey.HotKeyAction.CreateAgendaItem)
            HotKeysManager.SetShortCut(AgendaItemCreateButtonItem, HotKey.HotKeyAction.CreateAgendaItem)
            HotKeysManager.SetShortCut(AgendaFunctionsPropertiesButtonItem, HotKey.HotKeyAction.ViewItemProperties)
            HotKeysManager.SetShortCut(AgendaFunctionsDeleteButtonItem, HotKey.HotKeyAction.DeleteAgendaItem)
            ' Unlike the other entries, this one goes through SetAlternateShortCutText rather than
            ' SetShortCut.
            HotKeysManager.SetAlternateShortCutText(SendNumberToClipboardButtonItem, HotKey.HotKeyAction.CopyDocumentNumberToClipboard)
            HotKeysManager.SetShortCut(NewMediaFolderButtonItem, HotKey.HotKeyAction.CreateMediaFolder)
            HotKeysManager.SetShortCut(Media_CreateFolderButton, HotKey.HotKeyAction.CreateMediaFolder)
            HotKeysManager.SetShortCut(Media_ImportButton, HotKey.HotKeyAction.MediaImport)
            HotKeysManager.SetShortCut(Media_CheckOutButton, HotKey.HotKeyAction.CheckOut)
            HotKeysManager.SetShortCut(Media_ShowButton, HotKey.HotKeyAction.OpenCloseViewBar)
        End Sub

#Region "Restore documet"

        ''' <summary>
        ''' Returns True only when the restored document's parent id and parent type both match the
        ''' node of the explorer currently shown. refreshExplorerType is ByRef and is set as soon as
        ''' a visible explorer is found, even when the function then returns False, so callers must
        ''' read it together with the result.
        ''' </summary>
        Private Function RestoreDocument_IsCurrentExplorerShouldBeRefreshed(ByVal docToRestore As DocumentDeleteManager.DeletedDocument, ByRef refreshExplorerType As ExplorerTypeForRefreshAfterRestoreDoc) As Boolean
            Dim currentExplorer As IExplorerParent = Nothing
            Dim result As Boolean = False
            Try
                ' A Nothing document returns False before refreshExplorerType is touched, so it
                ' keeps the caller's value.
                If docToRestore Is Nothing Then Return result
                ' The media explorer is tested first, so when both explorers are visible the media
                ' explorer is the one compared.
                If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible = True Then
                    currentExplorer = MediaExplorer
                    refreshExplorerType = ExplorerTypeForRefreshAfterRestoreDoc.MediaExplorerType
                ElseIf OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible = True Then
                    currentExplorer = OUTreeExplorer
                    refreshExplorerType = ExplorerTypeForRefreshAfterRestoreDoc.OUTreeExplorerType
                End If
                ' No visible explorer, or one without a node, means there is nothing to compare
                ' against, so the answer is False.
                If currentExplorer Is Nothing OrElse currentExplorer.Node Is Nothing Then
                    Return result
                End If
                ' When a current OU tree explorer is set, the chosen explorer must be that same
                ' object. For example, if the media explorer was picked while
                ' CurrentOUTreeExplorer is set, the references differ and the result is False.
                If CurrentOUTreeExplorer IsNot Nothing AndAlso CurrentOUTreeExplorer IsNot currentExplorer Then
                    Return result
                End If
                ' The node type enum is cast to Integer to match ParentTypeId. For example,
                ' ParentId 42 with ParentTypeId 3 matches only a node whose Id is 42 and whose
                ' NodeType converts to 3.
                If docToRestore.ParentId = currentExplorer.Node.Id AndAlso docToRestore.ParentTypeId = CType(currentExplorer.Node.NodeType, Integer) Then
                    result = True
                    Return result
                End If
            Catch ex As Exception
                ' Any exception yields False, but refreshExplorerType keeps whatever value was
                ' already assigned above.
                result = False
            End Try
            Return result
        End Function

#End Region 'Restore documet

        ''' <summary>
        ''' Candidates are tried in a fixed order: the three trees, the OU tree explorer grid, the
        ''' two start-page recent lists, the contact group grids, the hierarchy grid and the search
        ''' grid. The first candidate that qualifies decides the result, and True means a menu was
        ''' shown.
        ''' </summary>
        Private Function ShowContextMenuForShiftF10() As Boolean
            Try
                ' A focused tree with a selected node ends the search here. It does so even when
                ' the node has empty bounds, in which case False is returned and no later
                ' candidate is tried.
                If OUTree IsNot Nothing AndAlso OUTree.Visible = True AndAlso OUTree.Focused = True AndAlso OUTree.SelectedNode IsNot Nothing Then
                    Dim nodeRectangle As Rectangle = OUTree.SelectedNode.Bounds
                    If nodeRectangle <> Rectangle.Empty Then
                        ' The menu is anchored 20 pixels right of the node's left edge, at its
                        ' bottom, then converted to screen coordinates. For example, bounds with
                        ' Left 10 and Bottom 40 give the client point (30, 40) before conversion.
                        Dim pointToShowMenuAtNeeded = OUTree.PointToScreen(New Point(nodeRectangle.Left + 20, nodeRectangle.Bottom))
                        OUTree.BuildAndShowContextMenuForSelectedNode(pointToShowMenuAtNeeded)
                        Return True
                    Else
                        Return False
                    End If
                End If

                If ContactTree IsNot Nothing AndAlso ContactTree.Visible = True AndAlso ContactTree.Focused = True AndAlso ContactTree.SelectedNode IsNot Nothing Then
                    Dim nodeRectangle As Rectangle = ContactTree.SelectedNode.Bounds
                    If nodeRectangle <> Rectangle.Empty Then
                        Dim pointToShowMenuAtNeeded = ContactTree.PointToScreen(New Point(nodeRectangle.Left + 20, nodeRectangle.Bottom))
                        ContactTree.BuildAndShowContextMenuForSelectedNode(pointToShowMenuAtNeeded)
                        Return True
                    Else
                        Return False
                    End If
                End If
                If JournalTree IsNot Nothing AndAlso JournalTree.Visible = True AndAlso JournalTree.Focused = True AndAlso JournalTree.SelectedNode IsNot Nothing Then
                    Dim nodeRectangle As Rectangle = JournalTree.SelectedNode.Bounds
                    If nodeRectangle <> Rectangle.Empty Then
                        Dim pointToShowMenuAtNeeded = JournalTree.PointToScreen(New Point(nodeRectangle.Left + 20, nodeRectangle.Bottom))
                        JournalTree.BuildAndShowContextMenuForSelectedNode(pointToShowMenuAtNeeded)
                        Return True
                    Else
                        Return False
                    End If
                End If
                ' The grid path applies only while the OU tree itself is not focused, so a focused
                ' tree is handled by the branch above. This branch also needs OUTree to be
                ' non-Nothing.
                If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.Visible = True AndAlso OUTree IsNot Nothing AndAlso OUTree.Focused = False Then
                    Dim explorerGrid As DataGridView = OUTreeExplorer.OUTreeExplorerDataGridView
                    If explorerGrid Is Nothing Then
                        Return False
                    End If
                    ' The menu is rebuilt on each call, either for the selected items or for empty
                    ' space, and it is attached to the grid's ContextMenuStrip that is checked
                    ' next.
                    If OUTreeExplorer.SelectedItems IsNot Nothing AndAlso OUTreeExplorer.SelectedItems.Count > 0 Then
                        OUTreeExplorer.BuildContextMenuForSelectedItems()
                    Else
                        OUTreeExplorer.BuildContextMenuForEmptySpace()
                    End If
                    ' A built menu with no items is treated as nothing to show, and False is
                    ' returned.
                    If explorerGrid.ContextMenuStrip IsNot Nothing AndAlso explorerGrid.ContextMenuStrip.Items.Count > 0 Then
                        Dim pointToShowMenuAt As Point
                        If explorerGrid.CurrentRow IsNot Nothing Then
                            Dim rowRectangle As Rectangle = explorerGrid.GetRowDisplayRectangle(explorerGrid.CurrentRow.Index, True)
                            ' The menu opens 50 pixels into the current row, at its vertical
                            ' middle. For example, a row with Left 0, Top 100 and Height 22 gives
                            ' (50, 111). CInt rounds halves to even, so a height of 21 gives an
                            ' offset of 10, not 11.
                            pointToShowMenuAt = New Point(rowRectangle.Left + 50, rowRectangle.Top + CInt(rowRectangle.Height / 2))
                        Else
                            ' With no current row, a fixed point 50 pixels in from the grid's
                            ' top-left corner is used. Show(control, point) reads this point
                            ' relative to the grid.
                            pointToShowMenuAt = New Point(50, 50)
                        End If
                        explorerGrid.ContextMenuStrip.Show(explorerGrid, pointToShowMenuAt)
                        Return True
                    Else
                        Return False
                    End If
                End If
                ' The recent-documents list is checked before the recent-files list, so if both
                ' somehow report as active, the documents list wins.
                If StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive = True AndAlso StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                    StartUpPage.MostRecentlyUsedDocument.BuildAndShowContextMenuForSelectedRow()
                    Return True
                End If
                If StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive = True AndAlso StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                    StartUpPage.MostRecentlyUsedFile.BuildAndShowContextMenuForSelectedRow()
                    Return True
                End If
                ' The root-items grid and the items grid call different builders on the contact
                ' group explorer, one for a selected row and one for a selected item. Each grid
                ' needs focus and at least one selected row.
                If ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible = True AndAlso ContactGroupExplorer.RootItemsGridView IsNot Nothing AndAlso ContactGroupExplorer.RootItemsGridView.Focused AndAlso ContactGroupExplorer.RootItemsGridView.SelectedRows.Count > 0 Then
                    ContactGroupExplorer.BuildAndShowContextMenuForSelectedRow()
                    Return True
                End If
                If ContactGroupExplorer IsNot Nothing AndAlso ContactGroupExplorer.Visible = True AndAlso ContactGroupExplorer.ItemsGridView IsNot Nothing AndAlso ContactGroupExplorer.ItemsGridView.Focused AndAlso ContactGroupExplorer.ItemsGridView.SelectedRows.Count > 0 Then
                    ContactGroupExplorer.BuildAndShowContextMenuForSelectedItem()
                    Return True
                End If
                If CurrentHierarchyItemExplorer IsNot Nothing AndAlso CurrentHierarchyItemExplorer.Visible = True AndAlso CurrentHierarchyItemExplorer.HierarchyItemDataGridView IsNot Nothing AndAlso CurrentHierarchyItemExplorer.HierarchyItemDataGridView.Focused AndAlso CurrentHierarchyItemExplorer.HierarchyItemDataGridView.SelectedRows.Count > 0 Then
                    CurrentHierarchyItemExplorer.BuildAndShowContextMenuForSelectedRow()
                    Return True
                End If
                If AllSearches IsNot Nothing AndAlso AllSearches.Visible = True AndAlso AllSearches.Grid IsNot Nothing AndAlso AllSearches.Grid.Focused AndAlso AllSearches.Grid.SelectedRows.Count > 0 Then
                    AllSearches.BuildAndShowContextMenuForSelectedRow()

                    Return True
                End If
            Catch ex As Exception
            End Try
            ' Exceptions from any candidate are swallowed, so an error while building a menu is
            ' reported to the caller the same way as having no menu to show.
            Return False
        End Function

        Private Sub DebugGetResourceMethods()
            ' With createIfNotExists False the ResourceManager returns a set only if one is
            ' already loaded, otherwise Nothing. With tryParents True it falls back to parent
            ' cultures. The result is passed unchanged to the shared helper together with a fixed
            ' output folder.
            Dim resourceSet = My.Resources.ResourceManager.GetResourceSet(System.Globalization.CultureInfo.CurrentCulture, False, True)
            Dim path As String = "e:\Dev\GartaNia\Client\Resources\"
            CommonFunctions.DebugGetResourceMethods(resourceSet, path)

        End Sub

#Region "Document Area"
        ''' <summary>
        ''' A search sits where explorers sit, in cell (0,3) spanning 2 columns; while it shows, the
        ''' rows above take no height (RemovePathSelectorAndViewBar), so it fills the area. Hidden, it
        ''' spans no cell of another control (Mono's TableLayoutPanel lays out hidden controls too).
        ''' </summary>
        Private Sub AddSearchToDocumentArea(ByVal control As Control)
            ' Controls.Add with column 0 and row 3 both adds the control and assigns its cell; the
            ' span is set afterwards so it covers both columns.
            DocumentAreaTableLayoutPanel.Controls.Add(control, 0, 3)
            DocumentAreaTableLayoutPanel.SetColumnSpan(control, 2)
        End Sub
        ''' <summary>
        ''' The type test runs first, and only controls that pass it have their names compared. The
        ''' comparison lowercases both sides, so "Inbox" matches "INBOX". The first match in
        ''' Controls order is returned, and Nothing when there is none. name must not be Nothing
        ''' once a control passes the type test.
        ''' </summary>
        Public Function FindOnDocumentArea(ByVal IsOfExpectedType As GartaNia.Client.ClientInterfaces.IExplorerManager.IsOfExpectedType, ByVal name As String) As Control
            Dim resultControl As Control = Nothing
            For Each c As Control In DocumentAreaTableLayoutPanel.Controls
                If IsOfExpectedType(c) AndAlso c.Name.ToLower.Equals(name.ToLower) Then
                    resultControl = c
                    Exit For
                End If
            Next
            Return resultControl
        End Function
        ''' <summary>
        ''' Explorers and searches are placed in row 3 (AddExplorerToDocumentArea,
        ''' AddSearchToDocumentArea), so only visible controls in that row count. The first one in
        ''' Controls order wins.
        ''' </summary>
        Private Function GetExplorerFromDocumentArea() As Control
            ' Return Control visible and having TableLayout.GetRow(c)=3
            For Each c As Control In DocumentAreaTableLayoutPanel.Controls
                If c.Visible AndAlso DocumentAreaTableLayoutPanel.GetRow(c) = 3 Then
                    Return c
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Only adds the control to the shared cell, alongside whatever row-3 controls are already
        ''' there. Hiding the others is left to HideExplorerInDocumentArea.
        ''' </summary>
        Public Sub AddExplorerToDocumentArea(ByVal control As Control)
            DocumentAreaTableLayoutPanel.Controls.Add(control, 0, 3)
            DocumentAreaTableLayoutPanel.SetColumnSpan(control, 2)
        End Sub
        ''' <summary>
        ''' A Nothing control does nothing. The control passed in is moved to the front but is not
        ''' shown here. Its Visible state is left as it was.
        ''' </summary>
        Public Sub HideExplorerInDocumentArea(ByVal currentControl As Control)
            If currentControl IsNot Nothing Then
                ' The control shown goes first: Mono's TableLayoutPanel gives a shared cell to the first of its controls, hidden or not.
                If DocumentAreaTableLayoutPanel.Controls.Contains(currentControl) Then DocumentAreaTableLayoutPanel.Controls.SetChildIndex(currentControl, 0)
                ' Every control other than the one passed in and the fixed layout parts is hidden.
                ' The fixed parts are the view bar, the top panel, the parent file control, the
                ' navigation control and its layout container. This includes explorers and
                ' searches in row 3.
                For Each c As Control In DocumentAreaTableLayoutPanel.Controls
                    If c IsNot currentControl AndAlso c IsNot ViewBar AndAlso c IsNot TopTableLayoutPanel AndAlso c IsNot ParentFileControl AndAlso c IsNot BackForwardNavigationControl AndAlso c IsNot LayoutControlForViewBarAndCrumbBar Then
                        c.Hide()
                    End If
                    ' The navigation control and the view-bar/crumb-bar layout are shown or hidden
                    ' only according to whether an organisation tab is selected. They are never
                    ' hidden just because another explorer becomes current.
                    If c Is BackForwardNavigationControl OrElse c Is LayoutControlForViewBarAndCrumbBar Then
                        If Not IsSelectedAnyOrganisationTab() Then
                            c.Hide()
                        Else
                            c.Show()
                        End If
                    End If
                Next
            End If
        End Sub
        Private Sub Debug_ExplorerInDocumentArea(ByVal methodName As String, ByVal control As Control)
        End Sub

        Private Sub Debug_DocumentAreaListOfControls()
        End Sub

        ''' <summary>
        ''' Membership is by object reference, not by name. Any child counts, including the fixed
        ''' layout parts, not only explorers, and Nothing returns False.
        ''' </summary>
        Public Function HasExplorerInDocumentArea(ByVal controlToSearch As Control) As Boolean
            If controlToSearch Is Nothing Then Return False
            For Each c As Control In DocumentAreaTableLayoutPanel.Controls
                If c Is controlToSearch Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Layout is suspended so the removals cause a single layout pass on resume. Controls are
        ''' removed only if present, so calling this twice is harmless. Removed controls are not
        ''' disposed here. BackForwardNavigationControl stays in the panel, in its container in cell
        ''' (0,0) (hidden outside the organisation tabs), so under Mono hidden explorers and searches
        ''' do not move into that cell and push the top panel beside it out, as before any search.
        ''' </summary>
        Public Sub RemovePathSelectorAndViewBar()
            Try
                DocumentAreaTableLayoutPanel.SuspendLayout()
                If DocumentAreaTableLayoutPanel.Controls.Contains(ViewBar) Then
                    DocumentAreaTableLayoutPanel.Controls.Remove(ViewBar)
                End If
                If DocumentAreaTableLayoutPanel.Controls.Contains(TopTableLayoutPanel) Then
                    DocumentAreaTableLayoutPanel.Controls.Remove(TopTableLayoutPanel)
                End If
                If DocumentAreaTableLayoutPanel.Controls.Contains(ParentFileControl) Then
                    DocumentAreaTableLayoutPanel.Controls.Remove(ParentFileControl)
                End If


                ' Passing True runs the pending layout immediately, so the freed rows collapse in
                ' the single pass the summary refers to.
                DocumentAreaTableLayoutPanel.ResumeLayout(True)
            Catch ex As Exception
                ' Failures are logged through LogFromClient rather than rethrown, so callers
                ' continue as though the removal finished.
                LogException.LogFromClient(GartaNia.Client.Common.MyApplication.Provider, ex, True)
            End Try
        End Sub
#End Region 'Document Area




    End Class

End Namespace

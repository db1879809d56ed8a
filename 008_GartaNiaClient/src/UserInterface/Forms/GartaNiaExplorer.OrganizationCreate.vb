' Handles the Organization tab of the explorer form: refreshing the OU grid, showing the start-up
' page, reacting to the Organization ribbon button, keeping the tree selection in step with grid
' double-clicks, and creating new items under the selected tree node. Every create button handler
' funnels into CreateNewOrganizationItem. That method picks an action class from the job, copies
' the parent node's identity onto it, and executes it through an Action wrapper. While a
' double-click moves the tree selection, grid events are switched off and then restored in a
' Finally block, so the grid does not react to the tree change it caused.
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.UserInterface.GroupsAndUsers

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements System.Windows.Forms.IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region "OrgaButtonItem_CheckedChanged, OrganizationButtonItem_Click "

    ''' <summary>
    ''' With cloneProvider True, the refresh runs against a clone of the application provider, and
    ''' the Using block disposes the clone once the overload returns. Otherwise the shared
    ''' MyApplication.Provider is passed directly. The remaining arguments are forwarded unchanged
    ''' to the provider-taking overload.
    ''' </summary>
    Public Sub RefreshOUGrid(ByVal oNode As DevComponents.AdvTree.Node, ByVal cloneProvider As Boolean, Optional ByVal forceReloadFromServer As Boolean = True, Optional ByVal favListFilter As FavouritesListFilter = FavouritesListFilter.GetAllItemExceptDeleted)
        If cloneProvider = True Then
            Using clone As Fundamentals.Model.Providers.WebService.Provider = MyApplication.Provider.Clone()
                RefreshOUGrid(oNode, clone, forceReloadFromServer, favListFilter)
            End Using
        Else
            RefreshOUGrid(oNode, MyApplication.Provider, forceReloadFromServer, favListFilter)
        End If
    End Sub
    ''' <summary>
    ''' This method governs the called display of StartUp Page ( instead of the usual explorer's grid )
    ''' with a max number of mru items .( mru max number is settable via options ) </summary>
    ''' <param name="numberOfMru">the requested max number of mru items shown on startup page</param>
    Public Sub RefreshStartUpPage(ByVal numberOfMru As Int32)
        ' Nothing is shown while the form is closing or while GartaNiaExplorerShouldLocateDno is
        ' set.
        If Me.IsBeingClosed OrElse GartaNiaExplorerShouldLocateDno Then Exit Sub
        ' The tabs holder is created only once, and StartUpPage is captured from it at the same
        ' moment. Later calls therefore reuse the same holder and page.
        If FavouriteTabsHolder Is Nothing Then
            FavouriteTabsHolder = New Favourite.FavouriteTabsHolder(AddressOf SearchListGridSelectionChanged)
            ' keep for easy refernce within code 
            StartUpPage = FavouriteTabsHolder.StartUpPage
        End If

        ' If the holder exposes no start-up page, the method does nothing further.
        If StartUpPage IsNot Nothing Then
            StartUpPage.NumberOfMru = numberOfMru
            FavouriteTabsHolder.Dock = DockStyle.Fill

            ' look if there is already a FavouriteAndSearchResult explorer among document area explorers
            Dim explorer As Control = Me.FindOnDocumentArea(Function(ctrl As Control) ( TypeOf ctrl Is Favourite.FavouriteTabsHolder ), "FavouriteTabControl")
            ' yes, there is already a fav&search expl w/ FavouriteTabControl
            If explorer IsNot Nothing Then
                ' hide this explorer 
                HideExplorerInDocumentArea(FavouriteTabsHolder)
                ' A holder already present in the document area takes precedence. It is shown, its
                ' MRU files are reloaded, and both MRU lists re-check their selection. Its
                ' selected tab is refreshed only when its MRUPosition is above zero.
                explorer.Show()
                DirectCast(explorer, Favourite.FavouriteTabsHolder).StartUpPage.RefreshMRUFiles(True)
                DirectCast(DirectCast(explorer, Favourite.FavouriteTabsHolder).StartUpPage.MostRecentlyUsedDocument, MostRecentlyUsed).CheckSelection()
                DirectCast(DirectCast(explorer, Favourite.FavouriteTabsHolder).StartUpPage.MostRecentlyUsedFile, MostRecentlyUsed).CheckSelection()
                If DirectCast(explorer, Favourite.FavouriteTabsHolder).MRUPosition > 0 Then
                    DirectCast(explorer, Favourite.FavouriteTabsHolder).RefreshSelectedTab(FavouriteTabsHolder.FavouriteTabControl.SelectedTab, True)
                End If
                ' Leaving here keeps the form's own holder from being added to the document area a
                ' second time.
                Exit Sub
            End If
            ' On the first-time path the holder is added to the document area, hidden through the
            ' same routine used elsewhere, and then shown on its own.
            AddExplorerToDocumentArea(FavouriteTabsHolder)
            ' Hide 
            HideExplorerInDocumentArea(FavouriteTabsHolder)
            ' unhide this explorer 
            FavouriteTabsHolder.Show()
            ' When MRUPosition is above zero, the selected tab is refreshed, and the second
            ' argument is True only for positions above one. For example, position 1 passes False
            ' and position 2 passes True. At position 0, the MRU files are reloaded only if
            ' ExplorerWasShown is set. Otherwise nothing is refreshed.
            If FavouriteTabsHolder.MRUPosition > 0 Then
                FavouriteTabsHolder.RefreshSelectedTab(FavouriteTabsHolder.FavouriteTabControl.SelectedTab, FavouriteTabsHolder.MRUPosition > 1)

            ElseIf ExplorerWasShown Then
                FavouriteTabsHolder.StartUpPage.RefreshMRUFiles(True)
            End If
            ' Both MRU lists re-check their selection on every path that reaches this point.
            DirectCast(StartUpPage.MostRecentlyUsedDocument, MostRecentlyUsed).CheckSelection()
            DirectCast(StartUpPage.MostRecentlyUsedFile, MostRecentlyUsed).CheckSelection()
        End If
    End Sub

    ''' <summary>
    ''' Places the path selector and view bar when the Organization button becomes checked, and
    ''' removes them when it is unchecked. The handler returns early during close and while
    ''' AllTab_CheckedChanged is toggling the button.
    ''' </summary>
    Private Sub OrganizationButtonItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganizationButtonItem.CheckedChanged

        ' When you close explorer window or application the form is not visible and therefore we do not need checked chnage
        If Me.IsBeingClosed Then Return
        ' In AllTab_CheckedChanged The checked property of this button is temp made false and true. so this code is being invoked when this property is changed .
        ' To prevent trouble we should not prceed if AllTab_CheckedChanged is executing 
        If Me.AllTab_CheckedChanged_ProcessingFlag = True Then Return
        ' The crumb bar is refreshed before the path selector is placed, so the bar shows the
        ' current tree path.
        If OrganizationButtonItem.Checked Then
            OUTree.RefreshCrumbBar()
            PlacePathSelectorAndViewBar()
        Else
            RemovePathSelectorAndViewBar()
        End If

    End Sub

    ''' <summary>
    ''' Selects the first item and expands it on the ou treeview when 'Organizaton' button item 
    ''' is clicked
    ''' </summary>
    ''' <remarks>
    ''' This method is also selecteds explorer using CheckRibbon Buttons .
    ''' Note that this method is also called from SwitchToCabinetAndFindDocumentToShow
    ''' Therefore do not assume that Click of Organization tab is done by user. 
    ''' </remarks>
    Private Sub OrganizationButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrganizationButtonItem.Click
        'Return if form is being closed or Organization Tree is empty
        If Me.IsBeingClosed OrElse OUTree.Nodes.Count = 0 Then Return

        ' With no selection, the first root node and its first child are expanded. The child is
        ' expanded only when the first root node has one.
        If OUTree.SelectedNode Is Nothing Then
            OUTree.SelectedNode = OUTree.Nodes(0)
            OUTree.Nodes(0).Expand()
            If OUTree.Nodes(0).Nodes.Count > 0 Then OUTree.Nodes(0).Nodes(0).Expand()
        End If

        ' The tab switch and grid refresh happen only when a last-used tab is recorded and it is
        ' not the Organisation tab. With LastUsedTab Nothing, neither happens.
        If Me.LastUsedTab IsNot Nothing Then
            If Not LastUsedTab.Equals(OrganisationTab) Then
                Me.ShowParentFileControl(Me.OrganisationTab, SourceOfCallTheMethod.OrganizationButtonClick)
                If Me.OUTree.IsDailyMailNodeSelected Then
                    RefreshDailyMailGrid()
                Else
                    ' The refresh uses the shared provider and does not force a reload from the
                    ' server.
                    RefreshOUGrid(OUTree.SelectedNode, cloneProvider:=False, forceReloadFromServer:=False)
                End If
            End If
        End If
        ' Tab activation and the ribbon repaint run on every click that passes the initial guard.
        ActivateOrgTab()
        MainRibbon.Refresh()

        ' Ribbon buttons follow the first source that applies, in this order. First comes a
        ' visible OU grid with selected rows, which also receives focus. Next is the media
        ' explorer. Otherwise the buttons follow the tree node alone.
        If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.SelectedRowsCount > 0 AndAlso OUTreeExplorer.Visible Then
            CheckRibbonButtons(OUTreeExplorer, OUTreeExplorer.SelectedItem, OUTree.SelectedNode, False)
            OUTreeExplorer.FocusGrid()
        ElseIf IsMediaExplorerSelected() Then
            Me.CheckRibbonButtons(Me.MediaExplorer, Me.MediaExplorer.SelectedItem, OUTree.SelectedNode, False)
        Else

            CheckRibbonButtons(Nothing, Nothing, OUTree.SelectedNode, False)

        End If
        Me.RefreshButtonItem.Enabled = True
    End Sub

#End Region

#Region "OrgaTabEvents"
    ''' <summary>
    ''' Focusing the OU grid re-activates the Organization tab.
    ''' </summary>
    Private Sub OUTreeExplorer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles OUTreeExplorer.GotFocus
        ActivateOrgTab()
    End Sub

    ''' <summary>
    ''' Serves double-clicks from both the OU grid and the media explorer. It expands the selected
    ''' tree node and moves the selection to the child whose Id and type match the clicked item.
    ''' Without a selected tree node it does nothing.
    ''' </summary>
    Private Sub OUTreeExplorer_GridDoubleClick(ByVal OUItem As GartaNia.Client.UserInterface.OU.OUItem) Handles OUTreeExplorer.OUGridDoubleClick, MediaExplorer.GridDoubleClick
        If Me.OUTree.SelectedNode Is Nothing Then Return
        Me.OUTree.SelectedNode.Expand()
        If OUItem IsNot Nothing Then
            Dim foundMatchingChild As Boolean = False
            For Each child As DevComponents.AdvTree.Node In Me.OUTree.SelectedNode.Nodes()
                If CompareNodeAndOUItem(child, OUItem) = True Then
                    ' CanGenerateEvent is turned off while the tree selection changes, so the grid
                    ' does not handle that change. The Finally block turns it back on, including
                    ' when Exit For leaves the loop.
                    Try
                        If OUTreeExplorer IsNot Nothing Then
                            Me.OUTreeExplorer.CanGenerateEvent = False
                        End If
                        Me.OUTree.SelectedNode = child
                        child.Expand()
                        foundMatchingChild = True

                        If OUTreeExplorer IsNot Nothing Then
                            Me.OUTreeExplorer.ClearSelection()
                            ' After the selection moves, the grid selection is cleared and
                            ' mouse-up suppression is turned on for the grid view.
                            Me.OUTreeExplorer.OUTreeExplorerDataGridView.SuppressMouseUp = True
                        End If
                        Exit For
                    Finally
                        If OUTreeExplorer IsNot Nothing Then
                            Me.OUTreeExplorer.CanGenerateEvent = True
                        End If
                    End Try
                End If
            Next
            ' If no child matched, the child nodes are reloaded and the search runs once more. For
            ' a DailyMailEmail parent, the clicked item is converted to a node and passed in as a
            ' one-item list. The second search changes the tree selection without switching off
            ' grid events.
            If foundMatchingChild = False Then
                If (DirectCast(Me.OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)).NodeType = NodeType.DailyMailEmail Then
                    Me.OUTree.UpdateChildNodes(Me.OUTree.SelectedNode, True, True, New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)(New Fundamentals.Model.Nodes.NodeBase() {OUItem.ToNodeBase}), True, Nothing)
                Else
                    Me.OUTree.UpdateChildNodes(Me.OUTree.SelectedNode, True, True, Nothing, False, Nothing)
                End If

                For Each child As DevComponents.AdvTree.Node In Me.OUTree.SelectedNode.Nodes()
                    If CompareNodeAndOUItem(child, OUItem) = True Then
                        Me.OUTree.SelectedNode = child
                        child.Expand()
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two nodes match only when both Id and node type are equal. A missing node, Tag or item, or a
    ''' Tag that is not a NodeBase, yields False.
    ''' </summary>
    Private Function CompareNodeAndOUItem(ByVal node As DevComponents.AdvTree.Node, ByVal item As OUItem) As Boolean
        If node Is Nothing OrElse node.Tag Is Nothing OrElse item Is Nothing Then Return False
        If TypeOf node.Tag Is Fundamentals.Model.Nodes.NodeBase Then
            Dim sourceNode As Fundamentals.Model.Nodes.NodeBase = DirectCast(node.Tag, Fundamentals.Model.Nodes.NodeBase)
            Return (sourceNode.Id = item.Id AndAlso sourceNode.NodeType = item.Type)
        Else
            Return False
        End If
    End Function

#Region "CreateButtons"
    ''' <summary>
    ''' Builds and executes the create action for a job under parentNode. A Nothing parent, or a job
    ''' with no case below, returns without creating or executing anything.
    ''' </summary>
    Public Sub CreateNewOrganizationItem(ByVal parentNode As GartaNia.Fundamentals.Model.Nodes.NodeBase, ByVal job As Fundamentals.Enums.Job, ByVal explorer As BaseClasses.ExplorerBase, Optional ByVal actionId As Int32 = Nothing, Optional ByVal openerType As Client.ActionModel.Action.OpenerType = 0)
        If parentNode Is Nothing Then Return
        Dim actionBase As Client.ActionModel.ActionBase
        ' Each job selects one action class. Several document-creation jobs share DocumentAction,
        ' and several folder jobs share FileFolderAction.
        Select Case job
            Case Fundamentals.Enums.Job.OUCreate
                actionBase = New Client.ActionModel.OUAction
            Case Fundamentals.Enums.Job.FileCreate
                actionBase = New Client.ActionModel.FileAction
            Case Fundamentals.Enums.Job.CreateShortCutForFile, Fundamentals.Enums.Job.CreateShortCutForDocument
                actionBase = New Client.ActionModel.ShortCutAction
            Case Fundamentals.Enums.Job.OuFolderCreate
                actionBase = New Client.ActionModel.OUFolderAction
            Case Fundamentals.Enums.Job.FileFolderCreate, Fundamentals.Enums.Job.MailExplorerFolderCreate, Fundamentals.Enums.Job.FileExplorerFolderCreate, Fundamentals.Enums.Job.FileCreateAgenda_folder, Fundamentals.Enums.Job.MediaExplorerFolderCreate
                actionBase = New Client.ActionModel.FileFolderAction
            Case Fundamentals.Enums.Job.CreateDocumentFromTemplate, Fundamentals.Enums.Job.CreateDocumentConfirm, Fundamentals.Enums.Job.DocumentCreateScratch, Fundamentals.Enums.Job.ReplaceWithNewVersion, Fundamentals.Enums.Job.Create_Document_EMail, Fundamentals.Enums.Job.Create_Agenda_Item, Fundamentals.Enums.Job.CreateDocumentBlockLayoutOffice, Fundamentals.Enums.Job.CreateDocumentLetterMergeDocument, Fundamentals.Enums.Job.CreateDocumentImportPDF, Fundamentals.Enums.Job.CreateLinkedDocument,
                 Fundamentals.Enums.Job.CreateNewTemplateDocument, Fundamentals.Enums.Job.RegisterDocumentToFileFromGallery
                actionBase = New Client.ActionModel.DocumentAction(Nothing)
            Case Fundamentals.Enums.Job.CreateFormFolder
                actionBase = New Client.ActionModel.FormFolderAction
            Case Fundamentals.Enums.Job.VersionCreateEMailMessage
                ' VersionCreateEMailMessage builds the same DocumentAction as the
                ' document-creation jobs. The difference is carried only by the Job value set
                ' later.
                actionBase = New Client.ActionModel.DocumentAction(Nothing)
            Case Else
                Return
        End Select
        ' actionId defaults to Nothing, which for Int32 is 0, so callers that omit it pass 0.
        actionBase.ActionId = actionId
        actionBase.Tree = Me.OUTree
        actionBase.Explorer = explorer
        actionBase.OpenerType = openerType
        ' The action records the parent node's Id, type and name, along with that node's own
        ' parent Id and parent type.
        actionBase.Id = parentNode.Id
        actionBase.Type = parentNode.NodeType
        actionBase.Name = parentNode.Name
        actionBase.ParentId = parentNode.Parent
        actionBase.ParentType = parentNode.ParentNodeType
        ' Only FileFolder parents supply HasChildDocuments and FolderType. For other parents these
        ' stay at the action's defaults.
        If TypeOf parentNode Is GartaNia.Fundamentals.Model.Nodes.FileFolder Then
            actionBase.HasChildDocuments = DirectCast(parentNode, GartaNia.Fundamentals.Model.Nodes.FileFolder).HasChildDocuments
            actionBase.FolderType = DirectCast(parentNode, GartaNia.Fundamentals.Model.Nodes.FileFolder).FolderType
        End If


        ' Params are filled only when a File node is used with CreateDocumentConfirm. The icon ids
        ' are added only when present and above zero. The three flags are always added as their
        ' ToString text.
        If TypeOf parentNode Is Nodes.File AndAlso job = Fundamentals.Enums.Job.CreateDocumentConfirm Then
            Dim pnFile As Nodes.File = DirectCast(parentNode, Nodes.File)
            Dim dic As New Dictionary(Of String, String)
            If pnFile.FileType IsNot Nothing AndAlso pnFile.FileType.Icon IsNot Nothing AndAlso pnFile.FileType.Icon.IconId > 0 Then
                dic.Add("FileTypeIconId", pnFile.FileType.Icon.IconId.ToString)
            End If
            If pnFile.FileStatus IsNot Nothing AndAlso pnFile.FileStatus.Icon IsNot Nothing AndAlso pnFile.FileStatus.Icon.IconId > 0 Then
                dic.Add("FileStatusIconId", pnFile.FileStatus.Icon.IconId.ToString)
            End If
            dic.Add("HasWebPage", pnFile.HasWebPage.ToString)
            dic.Add("IsShortcut", pnFile.IsShortCut.ToString)
            dic.Add("Locked", pnFile.Locked.ToString)
            actionBase.Params = dic
        End If

        actionBase.Job = job

        ' A sender is supplied only for template creation, only while the document host is
        ' visible, and only if no sender is already set.
        If job = Fundamentals.Enums.Job.CreateDocumentFromTemplate _
        AndAlso MyApplication.DocumentMultipleBaseHostWithoutCreateNew IsNot Nothing _
        AndAlso MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible _
        AndAlso actionBase.Sender Is Nothing Then
            actionBase.Sender = MyApplication.DocumentMultipleBaseHostWithoutCreateNew.FindDocumentExplorerOfSelectedPropertyHandler()
        End If

        ' The prepared action base is wrapped in an Action and executed immediately.
        Dim action As New Client.ActionModel.Action(actionBase)
        action.Execute()
    End Sub

    ' Event Handlers, to find correct parrams
    Private Sub OUCreateButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OUCreateButtonItem.Click
        ' Each create handler below passes the tree's selected node and the current explorer, and
        ' the handlers differ only in the job they request.
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.OUCreate, CurrentExplorer)
    End Sub

    Private Sub FileCreateButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCreateButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.FileCreate, CurrentExplorer)
    End Sub

    Private Sub FileShortCutCreateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileShortCutCreateButton.Click
        ' The shortcut is created only when the permission check for the selected tree node
        ' passes.
        If ShortcutManageCheckPermissionForOUTreeSelectedNode() Then
            CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateShortCutForFile, CurrentExplorer)
        End If
    End Sub

    Private Sub FolderCreateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FolderFileButtonItem.Click, FolderOUCreateButton.Click
        If OUTree.SelectedNode Is Nothing Then
            Return
        End If
        ' Organisation, file_ou, OU and OUFolder nodes get an OU folder. Every other node type
        ' gets a file folder.
        Dim node As Fundamentals.Model.Nodes.NodeBase = TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase)
        If node.NodeType = NodeType.organisation_org OrElse node.NodeType = NodeType.file_ou OrElse node.NodeType = NodeType.OU OrElse node.NodeType = NodeType.OUFolder Then
            CreateNewOrganizationItem(node, Fundamentals.Enums.Job.OuFolderCreate, CurrentExplorer)
        Else
            CreateNewOrganizationItem(node, Fundamentals.Enums.Job.FileFolderCreate, CurrentExplorer)
        End If

    End Sub

    Private Sub UploadEmailButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UploadEmailButton.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.Create_Document_EMail, CurrentExplorer)
    End Sub

    Private Sub CreateAgendaItemButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateAgendaItemButton.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.Create_Agenda_Item, CurrentExplorer)
    End Sub

    Private Sub UploadDocumentButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UploadDocumentButton.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateDocumentConfirm, CurrentExplorer)
    End Sub

    Private Sub CreateLetterMergeDocumentButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateLetterMergeDocumentButton.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateDocumentLetterMergeDocument, CurrentExplorer)
    End Sub

    Private Sub DocumentFromTemplateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocumentFromTemplateButton.Click
        ' The create call runs only when the button has no sub-items.
        If DocumentFromTemplateButton.SubItems.Count = 0 Then
            CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateDocumentFromTemplate, CurrentExplorer)
        End If
    End Sub

    Private Sub DocumentShortCutButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocumentShortCutButton.Click
        If ShortcutManageCheckPermissionForOUTreeSelectedNode() Then
            CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateShortCutForDocument, CurrentExplorer)
        End If
    End Sub

    Private Sub DocumentRegistrationButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocumentRegistrationButtonItem.Click
        ' As with the template button, registration runs only when the button has no sub-items.
        If DocumentRegistrationButtonItem.SubItems.Count = 0 Then
            CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.DocumentCreateScratch, CurrentExplorer)
        End If
    End Sub

    Private Sub ComposePDFButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComposePdfButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateDocumentImportPDF, CurrentExplorer)
    End Sub

    Private Sub NewFormFolderButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewFormFolderButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateFormFolder, CurrentExplorer)
    End Sub

    Private Sub NewMediaFolderButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewMediaFolderButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.MediaExplorerFolderCreate, CurrentExplorer)
    End Sub

    Private Sub NewEmailFolderButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewEmailFolderButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.MailExplorerFolderCreate, CurrentExplorer)
    End Sub

    Private Sub NewAgendaFolderButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewAgendaFolderButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.FileCreateAgenda_folder, CurrentExplorer)
    End Sub

    Private Sub LinkedDocumentButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkedDocumentButtonItem.Click
        CreateNewOrganizationItem(DirectCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase), Fundamentals.Enums.Job.CreateLinkedDocument, CurrentExplorer)
    End Sub
#End Region

    ''' <summary>
    ''' Both properties buttons share this handler. isSourceKeyboard is True only when the event
    ''' args identify the keyboard as the source, and any other args leave it False.
    ''' </summary>
    Public Sub PropertiesButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PropertiesButtonItem.Click, Media_PropertiesButton.Click
        Dim isSourceKeyboard As Boolean = False
        If TypeOf e Is DevComponents.DotNetBar.Events.EventSourceArgs Then isSourceKeyboard = DirectCast(e, DevComponents.DotNetBar.Events.EventSourceArgs).Source = DevComponents.DotNetBar.eEventSource.Keyboard
        Me.PropertiesButtonPerformAction(isSourceKeyboard)
    End Sub

#End Region
End Class

End Namespace

' Builds an action object from whatever the explorer form currently has selected, for the
' Properties and Delete commands, and runs it. Each public method checks the views in a fixed
' order and takes the first that matches: the OU explorer, the daily mail explorer, the media
' explorer, the hierarchy item explorer, the search results grid, the OU tree, then the start
' page's recently used document and file lists (Delete checks the search grid before the hierarchy
' explorer). The selected node's type decides both an Enums.Job value and an action subclass. A
' GetActionBaseFrom… helper for that view then fills the action in, and the result is wrapped in
' an Action and executed. The delete click handler forwards to DeleteButtonPerformAction only for
' certain active controls. After a confirmed delete from the focused tree, the selection moves to
' the deleted node's parent and the grid is refreshed.
Option Strict On
Imports CommonClasses.Functions
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Favourite
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region " Public Fields "
#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Opens properties for the current selection. When OuExplorerNeedsFocus is True, the OU
        ''' explorer must be both selected and focused to qualify; otherwise being selected is
        ''' enough. The first source that matches wins, so the order of the ElseIf chain sets which
        ''' view takes priority when several hold a selection. If no branch produces an action,
        ''' nothing is executed.
        ''' </summary>
        Public Sub PropertiesButtonPerformAction(Optional ByVal OuExplorerNeedsFocus As Boolean = False)
            Dim ResultingAction As ActionBase = Nothing
            ' The job is copied onto the action only at the end, and only if an action was built.
            ' A branch that assigns no job leaves the enum at its default value.
            Dim ResultingJob As Enums.Job
            ' The daily mail explorer shares this branch because it exposes its selection through
            ' the same OUItem. The Explorer reference set below is what tells the two apart for
            ' the action.
            If (If(OuExplorerNeedsFocus, IsOUExplorerSelectedAndFocused(), IsOUExplorerSelected()) OrElse IsDailyMailExplorerSelected()) Then
                ' Shortcut files and shortcut documents map to the same job and action type as the
                ' files and documents they point at.
                Select Case OUItem.Type
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUAction
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderAction
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File, Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.FileAction
                        ResultingAction = New FileAction()
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderAction
                        ResultingAction = New FileFolderAction()
                    Case Enums.NodeType.Document, Enums.NodeType.ShortCutDocument
                        ResultingJob = Enums.Job.DocumentAction
                        ResultingAction = New DocumentAction(Nothing)
                    Case Enums.NodeType.FormFolder
                        ResultingJob = Enums.Job.FormFolderAction
                        ResultingAction = New FormFolderAction()
                    Case Enums.NodeType.FormData
                        ResultingJob = Enums.Job.FormDataAction
                        ResultingAction = New FormDataAction()
                    Case Enums.NodeType.FavouriteFolder
                        ResultingJob = Enums.Job.FavouriteFolderAction
                        ResultingAction = New FavouriteFolderAction()
                End Select
                ' The helper receives the typed action and returns the instance that is used from
                ' here on. Anything set on the action must therefore be set after this call to be
                ' part of what executes.
                ResultingAction = GetActionBaseFromOUItem(ResultingAction)

                ResultingAction.UserDefinedTag = "LogAction"
                ' The action keeps a reference to the explorer it came from, either the daily mail
                ' explorer or the OU tree explorer currently shown.
                If IsDailyMailExplorerSelected() Then
                    ResultingAction.Explorer = DailyMailExplorer
                Else
                    ResultingAction.Explorer = CurrentOUTreeExplorer
                End If

            ElseIf IsMediaExplorerSelected() Then
                ' Only documents and file folders get a typed action in the media explorer. Any
                ' other selected type leaves the local as it was before the helper call.
                If MediaExplorer.SelectedItem.Type = Enums.NodeType.Document Then
                    ResultingJob = Enums.Job.DocumentAction
                    ResultingAction = New DocumentAction(Nothing)
                ElseIf MediaExplorer.SelectedItem.Type = Enums.NodeType.FileFolder Then
                    ResultingJob = Enums.Job.FileFolderAction
                    ResultingAction = New FileFolderAction()
                End If
                ResultingAction = GetActionBaseFromMediaItem(ResultingAction)
            ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
                Select Case OUItem.Type
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUAction
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderAction
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File, Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.FileAction
                        ResultingAction = New FileAction()
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderAction
                        ResultingAction = New FileFolderAction()
                    Case Enums.NodeType.Document, Enums.NodeType.ShortCutDocument
                        ResultingJob = Enums.Job.DocumentAction
                        ResultingAction = New DocumentAction(Nothing)
                    Case Else
                End Select
                ResultingAction = GetActionBaseFromJournalItem(ResultingAction)
            ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused And OUItem IsNot Nothing Then
                Select Case OUItem.Type
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUAction
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderAction
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File
                        ResultingJob = Enums.Job.FileAction
                        ResultingAction = New FileAction()
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderAction
                        ResultingAction = New FileFolderAction()
                    Case Enums.NodeType.Document
                        ResultingJob = Enums.Job.DocumentAction
                        ResultingAction = New DocumentAction(Nothing)
                    Case Else
                End Select
                ResultingAction = GetActionBaseFromListSearchResults(ResultingAction)
            ElseIf OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
                SuspendLayout()
                Select Case CType(OUTree.SelectedNode.Tag, NodeBase).NodeType
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUAction
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderAction
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File, Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.FileAction
                        ResultingAction = New FileAction()
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderAction
                        ResultingAction = New FileFolderAction()
                    Case Enums.NodeType.Document
                        ResultingJob = Enums.Job.DocumentAction
                        ResultingAction = New DocumentAction(Nothing)
                    Case Enums.NodeType.FormFolder
                        ResultingJob = Enums.Job.FormFolderAction
                        ResultingAction = New FormFolderAction()
                    Case Enums.NodeType.FavouriteFolder
                        ResultingJob = Enums.Job.FavouriteFolderAction
                        ResultingAction = New FavouriteFolderAction()
                    Case Else
                End Select
                ' Types that fall into Case Else, such as form data or shortcut documents, leave
                ' the action Nothing. This guard skips the helper call and the tag assignment for
                ' them.
                If ResultingAction IsNot Nothing Then
                    ResultingAction = GetActionBaseFromTreeNode(ResultingAction)
                    ResultingAction.UserDefinedTag = "LogAction"
                End If
                ResumeLayout()

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                    ResultingJob = Enums.Job.DocumentAction
                    ResultingAction = New DocumentAction(Nothing)
                    ResultingAction = GetActionBaseFromMruDocument(ResultingAction)
                    ResultingAction.UserDefinedTag = "LogAction"
                End If
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
                If StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                    ResultingJob = Enums.Job.FileAction
                    ResultingAction = New FileAction()
                    ResultingAction = GetActionBaseFromMruFile(ResultingAction)
                    ResultingAction.UserDefinedTag = "LogAction"
                End If

            End If
            ' Every action that reaches this point is tagged "LogAction", whichever branch built
            ' it. The Execute result is not inspected here, unlike in the delete path.
            If ResultingAction IsNot Nothing Then
                ResultingAction.Job = ResultingJob
                ResultingAction.UserDefinedTag = "LogAction"
                Dim CurrentAction As New Action(ResultingAction)
                CurrentAction.Execute()
            End If
        End Sub

        ''' <summary>
        ''' Opens the search panel scoped to the selected node. Only OUs, OU folders, files,
        ''' shortcut files and file folders qualify, and for file folders only when the folder is
        ''' not the trash basket. Every other node type, or no selection at all, does nothing.
        ''' </summary>
        Private Sub SearchInButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim selectedNode As NodeBase = GetSelectedNode()

            If selectedNode IsNot Nothing Then
                Dim ShowSearchPanel As Boolean = False
                Select Case selectedNode.NodeType
                    Case Enums.NodeType.OU
                        ShowSearchPanel = True
                    Case Enums.NodeType.OUFolder
                        ShowSearchPanel = True
                    Case Enums.NodeType.File, Enums.NodeType.ShortCutFile
                        ShowSearchPanel = True
                    Case Enums.NodeType.FileFolder
                        ' A file folder whose FolderType is TrashBasket is excluded, so searching
                        ' inside the trash basket is never offered.
                        If CType(selectedNode, Fundamentals.Model.Nodes.FileFolder).FolderType <> Fundamentals.Model.FileFolder.FolderTypes.TrashBasket Then
                            ShowSearchPanel = True
                        End If
                End Select
                If ShowSearchPanel = True Then
                    Dim IncludeInSearchResults As Boolean = False
                    ' When the search results list already exists and is visible, the flag passed
                    ' to ActivateSearchPanel is True; otherwise it is False.
                    If _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.Visible Then
                        IncludeInSearchResults = True
                    End If
                    ActivateSearchPanel(selectedNode, IncludeInSearchResults)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shared handler for the main delete button and the media delete button. It decides from
        ''' the form's active control whether a delete may run. A click arriving while any other
        ''' control is active does nothing.
        ''' </summary>
        Private Sub DeleteButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButtonItem.Click, Media_DeleteButton.Click
            ' This local shadows the form's ActiveControl property and captures it once for the
            ' type checks below.
            Dim ActiveControl As Control = Me.ActiveControl
            If ActiveControl IsNot Nothing Then
                ' Explorers and the favourites tab holder are accepted directly. The selection
                ' logic in DeleteButtonPerformAction then works out which view the delete applies
                ' to.
                If TypeOf ActiveControl Is ExplorerBase OrElse TypeOf ActiveControl Is Favourite.FavouriteTabsHolder Then
                    DeleteButtonPerformAction()
                ElseIf TypeOf ActiveControl Is RibbonControl AndAlso ActiveControl Is MainRibbon Then
                    If sender IsNot Nothing Then
                        If sender IsNot Nothing Then
                            If sender Is Media_DeleteButton Then
                                If GetRibbonTabEnumItemByMainRibbonSelectedTab() = RibbonTabEnumItem.MediaTabItem Then
                                    DeleteButtonPerformAction()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Deletes the current selection. It uses the same kinds of sources as the properties
        ''' command, but the OU explorer must be both selected and focused, and the search grid is
        ''' checked before the hierarchy explorer. In the OU explorer, selection counts choose
        ''' between single and "MultipleDelete" jobs.
        ''' </summary>
        Public Sub DeleteButtonPerformAction()
            Dim ResultingAction As ActionBase = Nothing
            Dim ResultingJob As Enums.Job
            ' Receives the parent of the selected tree node, and is assigned only in the OU tree
            ' branch. After a confirmed delete it becomes the tree's new selection.
            Dim Node As Node
            If IsOUExplorerSelectedAndFocused() Then
                Select Case OUItem.Type
                    Case Enums.NodeType.OU
                        ' The OU explorer's selection count picks the job. For example, two
                        ' selected OUs make SelectedOUCount() return 2, giving
                        ' OUActionMultipleDelete, while a single OU gives OUActionDelete. The same
                        ' pattern applies to the folder, file, form folder and form cases below.
                        If CurrentOUTreeExplorer.SelectedOUCount() > 1 Then
                            ResultingJob = Enums.Job.OUActionMultipleDelete
                        Else
                            ResultingJob = Enums.Job.OUActionDelete
                        End If

                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        If CurrentOUTreeExplorer.SelectedOUFolderCount() > 1 Then
                            ResultingJob = Enums.Job.OUFolderActionMultipleDelete
                        Else
                            ResultingJob = Enums.Job.OUFolderActionDelete
                        End If
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File
                        ' A node typed File but flagged IsShortCut is deleted as a shortcut: it
                        ' gets a ShortCutAction with the Desktop opener type instead of a
                        ' FileAction.
                        If Not OUItem.IsShortCut Then
                            If CurrentOUTreeExplorer.SelectedFilesCount(True) > 1 Then
                                ResultingJob = Enums.Job.FileActionMultipleDelete
                            Else
                                ResultingJob = Enums.Job.FileActionDelete
                            End If
                            ResultingAction = New FileAction()
                        Else
                            ResultingJob = Enums.Job.ShortCutFileActionDelete
                            ResultingAction = New ShortCutAction()
                            ResultingAction.OpenerType = Action.OpenerType.Desktop
                        End If
                    Case Enums.NodeType.FileFolder
                        If CurrentOUTreeExplorer.SelectedFileFoldersCount() > 1 Then
                            ResultingJob = Enums.Job.FileFolderActionMultipleDelete
                        Else
                            ResultingJob = Enums.Job.FileFolderActionDelete
                        End If
                        ResultingAction = New FileFolderAction()
                        ' The flag is True if any selected item is a file folder with child
                        ' folders. For example, folder A with no subfolders and folder B with one
                        ' gives True, and A alone gives False.
                        CType(ResultingAction, FileFolderAction).HasChildFolders = CurrentOUTreeExplorer.SelectedItems.Any(Function(n) n.Type = Enums.NodeType.FileFolder AndAlso n.HasChildFolders)
                    Case Enums.NodeType.Document
                        ' When the explorer reports a multiple selection and
                        ' AreAllSelectedItemsDocumentsAndDocumentShortcuts is True, one
                        ' mixed-objects action covers the whole selection. Otherwise the document
                        ' count picks a single or multiple document delete.
                        If CurrentOUTreeExplorer.MultipleSelectionExist AndAlso CurrentOUTreeExplorer.AreAllSelectedItemsDocumentsAndDocumentShortcuts Then
                            ResultingJob = Enums.Job.DeleteMixedFavouritesAction
                            ResultingAction = New MixedObjectsAction()
                        ElseIf CurrentOUTreeExplorer.SelectedDocumentsCount(True) > 1 Then
                            ResultingJob = Enums.Job.DocumentActionMultipleDelete
                            ResultingAction = New DocumentAction(Nothing)
                        Else
                            ResultingJob = Enums.Job.DocumentActionDelete
                            ResultingAction = New DocumentAction(Nothing)
                        End If
                    Case Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.ShortCutFileActionDelete
                        ResultingAction = New ShortCutAction()
                    Case Enums.NodeType.ShortCutDocument
                        ' Shortcut documents follow the same mixed-selection rule.
                        ' HasChildDocuments is set from SelectionContainsChildAttachments for a
                        ' mixed selection, or from AttachmentsNumber > 0 for a single shortcut.
                        If CurrentOUTreeExplorer.MultipleSelectionExist AndAlso CurrentOUTreeExplorer.AreAllSelectedItemsDocumentsAndDocumentShortcuts Then
                            ResultingJob = Enums.Job.DeleteMixedFavouritesAction
                            ResultingAction = New MixedObjectsAction()
                            If CurrentOUTreeExplorer.SelectionContainsChildAttachments Then
                                ResultingAction.HasChildDocuments = True
                            End If
                        Else
                            ResultingJob = Enums.Job.ShortCutDocumentActionDelete
                            ResultingAction = New ShortCutAction()
                            If OUItem.AttachmentsNumber > 0 Then
                                ResultingAction.HasChildDocuments = True
                            End If
                        End If

                    Case Enums.NodeType.FormFolder
                        If CurrentOUTreeExplorer.SelectedFormFoldersCount() > 1 Then
                            ResultingJob = Enums.Job.FormFolderActionMultipleDelete
                        Else
                            ResultingJob = Enums.Job.FormFolderActionDelete
                        End If
                        ResultingAction = New FormFolderAction()
                    Case Enums.NodeType.FormData
                        If CurrentOUTreeExplorer.SelectedFormsCount(True) > 1 Then
                            ResultingJob = Enums.Job.FormDataActionMultipleDelete
                        Else
                            ResultingJob = Enums.Job.FormDataActionDelete
                        End If
                        ResultingAction = New FormDataAction()
                    Case Enums.NodeType.FavouriteFolder
                        ResultingJob = Enums.Job.FavouriteFolderActionDelete
                        ResultingAction = New FavouriteFolderAction()
                End Select
                ResultingAction = GetActionBaseFromOUItem(ResultingAction)
            ElseIf IsDailyMailExplorerSelected() Then
                Select Case OUItem.Type
                    Case Enums.NodeType.Document
                        ResultingJob = Enums.Job.DocumentActionDelete
                        ResultingAction = New DocumentAction(Nothing)
                    Case Enums.NodeType.ShortCutDocument
                        ResultingJob = Enums.Job.ShortCutDocumentActionDelete
                        ResultingAction = New ShortCutAction()
                End Select
                ResultingAction = GetActionBaseFromOUItem(ResultingAction)
                ResultingAction.Explorer = DailyMailExplorer
            ElseIf IsMediaExplorerSelected() Then
                ' Anything in the media explorer that is not a file folder is deleted as a
                ' document. A count of exactly 1 gives the single job, and any other count gives
                ' the multiple job.
                If MediaExplorer.SelectedItem.Type = Enums.NodeType.FileFolder Then
                    ResultingAction = New FileFolderAction()
                    If MediaExplorer.SelectedItemsCount = 1 Then
                        ResultingJob = Enums.Job.FileFolderActionDelete
                    Else
                        ResultingJob = Enums.Job.FileFolderActionMultipleDelete
                    End If
                Else
                    ResultingAction = New DocumentAction(Nothing)
                    If MediaExplorer.SelectedItemsCount = 1 Then
                        ResultingJob = Enums.Job.DocumentActionDelete
                    Else
                        ResultingJob = Enums.Job.DocumentActionMultipleDelete
                    End If
                End If
                ResultingAction = GetActionBaseFromMediaItem(ResultingAction)
                ' HasChildFolders is computed after the helper call, so it lands on the instance
                ' the helper returned, which is the one executed. It is True if any selected media
                ' item is a file folder with child folders.
                If TypeOf ResultingAction Is FileFolderAction Then
                    CType(ResultingAction, FileFolderAction).HasChildFolders = MediaExplorer.SelectedItems.Any(Function(n) n.Type = Enums.NodeType.FileFolder AndAlso n.HasChildFolders)
                End If

            ElseIf _ListSearchResults IsNot Nothing AndAlso _ListSearchResults.GridIsFocused And OUItem IsNot Nothing Then
                Select Case OUItem.Type
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUActionDelete
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderActionDelete
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File
                        ResultingJob = Enums.Job.FileActionDelete
                        ResultingAction = New FileAction()
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderActionDelete
                        ResultingAction = New FileFolderAction()
                    Case Enums.NodeType.Document
                        If _ListSearchResults.SelectedItems.Count > 1 Then
                            ResultingJob = Enums.Job.DocumentActionMultipleDelete
                        Else
                            ResultingJob = Enums.Job.DocumentActionDelete
                        End If
                        ResultingAction = New DocumentAction(Nothing)
                    Case Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.ShortCutFileActionDelete
                    Case Enums.NodeType.ShortCutDocument
                        ResultingJob = Enums.Job.ShortCutDocumentActionDelete
                    Case Else
                End Select

                ResultingAction = GetActionBaseFromListSearchResults(ResultingAction)
            ElseIf IsHierarchyItemExplorerSelected AndAlso OUItem IsNot Nothing Then
                Select Case OUItem.Type
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUActionDelete
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderActionDelete
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File
                        ResultingJob = Enums.Job.FileActionDelete
                        ResultingAction = New FileAction()
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderActionDelete
                        ResultingAction = New FileFolderAction()
                    Case Enums.NodeType.Document
                        ResultingJob = Enums.Job.DocumentActionDelete
                        ResultingAction = New DocumentAction(Nothing)
                    Case Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.ShortCutFileActionDelete
                    Case Enums.NodeType.ShortCutDocument
                        ResultingJob = Enums.Job.ShortCutDocumentActionDelete
                    Case Else
                End Select
                ResultingAction = GetActionBaseFromJournalItem(ResultingAction)
            ElseIf OUTree.Focused AndAlso OUTree.SelectedNode IsNot Nothing Then
                ' In the tree branch the action is filled directly from the node: the file, file
                ' folder or form folder is converted and attached, and for file folders the title
                ' and HasChildFolders are set.
                Dim Selectednode As NodeBase = CType(OUTree.SelectedNode.Tag, NodeBase)

                Select Case Selectednode.NodeType
                    Case Enums.NodeType.OU
                        ResultingJob = Enums.Job.OUActionDelete
                        ResultingAction = New OUAction()
                    Case Enums.NodeType.OUFolder
                        ResultingJob = Enums.Job.OUFolderActionDelete
                        ResultingAction = New OUFolderAction()
                    Case Enums.NodeType.File
                        ' A File node flagged as a shortcut becomes a shortcut delete here too.
                        ' Only a real file gets its converted File object attached.
                        If Not CType(Selectednode, Fundamentals.Model.Nodes.File).IsShortCut Then
                            ResultingJob = Enums.Job.FileActionDelete
                            ResultingAction = New FileAction()
                            CType(ResultingAction, FileAction).CurrentFile = CType(Selectednode, Fundamentals.Model.Nodes.File).ConvertToFile()
                        Else
                            ResultingJob = Enums.Job.ShortCutFileActionDelete
                            ResultingAction = New ShortCutAction()
                        End If
                    Case Enums.NodeType.ShortCutFile
                        ResultingJob = Enums.Job.ShortCutFileActionDelete
                        ResultingAction = New ShortCutAction()
                        ResultingAction.OpenerType = Action.OpenerType.Explorer
                    Case Enums.NodeType.FileFolder
                        ResultingJob = Enums.Job.FileFolderActionDelete
                        ResultingAction = New FileFolderAction()
                        ResultingAction.Title = Selectednode.Name
                        If Selectednode.NodeType = Enums.NodeType.FileFolder Then
                            CType(ResultingAction, FileFolderAction).HasChildFolders = CType(Selectednode, Fundamentals.Model.Nodes.FileFolder).HasChildFolders
                            CType(ResultingAction, FileFolderAction).CurrentFileFolder = CType(Selectednode, Fundamentals.Model.Nodes.FileFolder).ConvertToFileFolder()
                        End If
                    Case Enums.NodeType.Document
                        ResultingJob = Enums.Job.DocumentActionDelete
                        ResultingAction = New DocumentAction(Nothing)
                    Case Enums.NodeType.FormFolder
                        ResultingJob = Enums.Job.FormFolderActionDelete
                        ResultingAction = New FormFolderAction()
                        CType(ResultingAction, FormFolderAction).CurrentFormFolder = CType(Selectednode, Fundamentals.Model.Nodes.FormFolder).ConvertToFormFolder()
                    Case Enums.NodeType.FavouriteFolder
                        ResultingJob = Enums.Job.FavouriteFolderActionDelete
                        ResultingAction = New FavouriteFolderAction()
                End Select
                If ResultingAction IsNot Nothing Then
                    ' The parent is captured before Execute because the selected node is the one
                    ' being deleted. Selecting the parent afterwards gives the tree a surviving
                    ' node to show.
                    ResultingAction = GetActionBaseFromTreeNode(ResultingAction)
                    Node = OUTree.SelectedNode.Parent
                End If
            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
                ' A delete from the recently used documents list runs only when that list is
                ' active and has at least one selected row.
                If StartUpPage.MostRecentlyUsedDocument.SelectedRowsCount > 0 Then
                    ResultingJob = Enums.Job.DocumentActionDelete
                    ResultingAction = New DocumentAction(Nothing)
                    ResultingAction = GetActionBaseFromMruDocument(ResultingAction)
                End If

            ElseIf StartUpPage IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile IsNot Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
                ' The recently used files list follows the same rule before a file delete is
                ' built.
                If StartUpPage.MostRecentlyUsedFile.SelectedRowsCount > 0 Then
                    ResultingJob = Enums.Job.FileActionDelete
                    ResultingAction = New FileAction()
                    ResultingAction = GetActionBaseFromMruFile(ResultingAction)
                End If
            End If
            If ResultingAction IsNot Nothing Then
                ResultingAction.Job = ResultingJob
                ' For document actions the external-publish flag is always read from OUItem,
                ' whichever branch built the action.
                If ResultingAction.Type = Enums.NodeType.Document AndAlso TypeOf ResultingAction Is DocumentAction Then
                    CType(ResultingAction, DocumentAction).IsPublishedOnExternalSite = OUItem.IsPublishedOnExternalSite
                End If
                Dim CurrentAction As New Action(ResultingAction)
                ' Execute returns a DialogResult. Only OK, with the tree still focused, leads to
                ' moving the selection and refreshing; cancelling leaves the tree as it was.
                Dim result As System.Windows.Forms.DialogResult = CurrentAction.Execute()
                If result = Windows.Forms.DialogResult.OK AndAlso OUTree.Focused Then
                    OUTree.SelectedNode = Node
                    ' Reloads the grid for the newly selected parent node with the All favourites
                    ' filter, so the deleted item no longer appears.
                    RefreshOUGrid(OUTree.SelectedNode, False, True, Enums.FavouritesListFilter.All)
                End If
            End If
        End Sub

#End Region

#Region " Private Fields and Constants "

#End Region

#Region "ClassDesigner Fields"

#End Region
    End Class
End Namespace
